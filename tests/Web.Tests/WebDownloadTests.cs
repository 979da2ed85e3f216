using System.Linq;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 237 Web/Control/Download.aspx?CID=&amp;Sequence=&amp;sv=&amp;db=, 231's 点击下载: an entry's content in 10K blocks, from a
    /// Range header's start; as the guest (ASClass.DbConn), as 231's readfile.aspx is asked, in a logged-in user's session,
    /// which stays his.
    /// </summary>
    [TestFixture]
    public class WebDownloadTests
    {
        static readonly byte[] Content = Enumerable.Range(0, 25000).Select(i => (byte)(i * 3 + i / 256)).ToArray();

        [Test]
        public void DownloadsTheContentAndResumesFromARange()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long id = DownloadTests.Stored(Content);
            string path = "/Web/Control/Download.aspx?CID=" + id + "&Sequence=0&sv=127.0.0.1%2c1433&db=quatatix";
            CollectionAssert.AreEqual(Content, DownloadTests.Body(site.Get(path)));
            var response = DownloadTests.Download(path, site, 15000);
            Assert.AreEqual(206, (int)response.StatusCode);
            CollectionAssert.AreEqual(Content.Skip(15000).ToArray(), DownloadTests.Body(response));
            // His own pages read as him still: the entry's content through File/ReadFile.aspx.
            CollectionAssert.AreEqual(Content, DownloadTests.Body(site.Get("/File/ReadFile.aspx?CID=" + id)));
        }

        [Test]
        public void AnotherDatabaseInTheAddressIsNotRead()
        {
            long id = DownloadTests.Stored(Content);
            CollectionAssert.AreEqual(Content, DownloadTests.Body(new Site().Get("/Web/Control/Download.aspx?CID=" + id + "&Sequence=0&sv=127.0.0.1%2c1433&db=mingcheng")));
        }
    }
}
