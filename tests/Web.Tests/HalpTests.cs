using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>216 Control/HtmlEditor/UploadImg.aspx (its file halp.asp.vb), 110's 上传签名: the user's signature picture (QuatatixUserScript).</summary>
    [TestFixture]
    public class HalpTests
    {
        internal const string Path = "/Control/HtmlEditor/UploadImg.aspx";

        [Test]
        public void EachPictureBecomesTheUsersSignature()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get(Path));
            foreach (byte[] picture in new[] { UpLoadImgTests.Png, UpLoadImgTests.Gif })
            {
                Assert.AreEqual("<script>parent.closeWin();</script>", Upload(site, page, "签名.png", picture));
                CollectionAssert.AreEqual(picture, UpLoadImgTests.Bytes(site, "/file/getImgData.aspx?XType=ReadScript"));
            }
        }

        [Test]
        public void WithoutAPictureItSaysSo()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.StartsWith("<script>alert('你没有选择图片!')</script>", Upload(site, Site.Text(site.Get(Path)), "", new byte[0]));
        }

        internal static string Upload(Site site, string page, string name, byte[] picture)
        {
            return Site.Text(site.PostFile(Path, page, "file", name, picture, new NameValueCollection { { "Button1", "上传" } }));
        }
    }
}
