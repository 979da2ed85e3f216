using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 355 Web/getImgData.aspx?XType=ReadScript (what 003's Handler_getImgData executes): the guest's (ASClass.DbConn)
    /// signature picture, asked in a logged-in user's session, which stays his.
    /// </summary>
    [TestFixture]
    public class WebGetImgDataTests
    {
        [Test]
        public void TheGuestsPictureThenTheUsersOwnOnceHeStoresIt()
        {
            byte[] guest = { 66, 77, 7, 7 };
            GetImgDataTests.Store(guest, 10000, ".bmp", "QuatatixUserScript"); // the seeded guest, anyone
            var site = new Site();
            site.LoginAsAdmin();
            CollectionAssert.AreEqual(guest, GetImgDataTests.Body(site.Get("/Web/getImgData.aspx?XType=ReadScript"), "image/bmp"));
            // His own, stored through 216 (110's 上传签名), comes from 247's address (110's 插入签名).
            Assert.AreEqual("<script>parent.closeWin();</script>", HalpTests.Upload(site, Site.Text(site.Get(HalpTests.Path)), "签名.png", UpLoadImgTests.Png));
            CollectionAssert.AreEqual(UpLoadImgTests.Png, UpLoadImgTests.Bytes(site, "/file/getImgData.aspx?XType=ReadScript"));
        }

        [Test]
        public void AnotherDatabaseInTheAddressIsNotRead()
        {
            byte[] guest = { 66, 77, 7, 7 };
            GetImgDataTests.Store(guest, 10000, ".bmp", "QuatatixUserScript");
            CollectionAssert.AreEqual(guest, GetImgDataTests.Body(new Site().Get("/Web/getImgData.aspx?XType=ReadScript&sv=127.0.0.1,1433&db=mingcheng"), "image/bmp"));
        }
    }
}
