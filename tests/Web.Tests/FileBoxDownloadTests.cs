using System;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>253 FileBox/Download.aspx (CID, Sequence, Login), the file box list's 下载: an entry's content in slices, resumed from a Range header's start.</summary>
    [TestFixture]
    public class FileBoxDownloadTests
    {
        static readonly byte[] Content = Enumerable.Range(0, 23456).Select(i => (byte)(i * 13 + i / 256)).ToArray();

        [Test]
        public void TheFileBoxListsLinkTheDownloadWithTheUsersLogin()
        {
            long id = DownloadTests.Stored(Content);
            var site = new Site();
            site.LoginAsAdmin();
            string login = Regex.Match(site.Ajax("FileBox_Filelist,Web", "GetLoginStr", "{}"), "\"value\":\"([^\"]*)\"").Groups[1].Value;
            // A download tool sends no session: the page logs in from Login.
            var response = DownloadTests.Download("/FileBox/Download.aspx?CID=" + id + "&Sequence=0&Login=" + login, null, null);
            Assert.AreEqual(200, (int)response.StatusCode);
            CollectionAssert.AreEqual(Content, DownloadTests.Body(response));
        }

        [Test]
        public void ARangeResumesFromItsStart()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var response = DownloadTests.Download("/FileBox/Download.aspx?CID=" + DownloadTests.Stored(Content) + "&Sequence=0", site, 20000);
            Assert.AreEqual(206, (int)response.StatusCode);
            Assert.AreEqual("bytes 20000-23455/23456", response.Headers["Content-Range"].Trim());
            CollectionAssert.AreEqual(Content.Skip(20000).ToArray(), DownloadTests.Body(response));
        }

        [Test]
        public void ARangeWithAnEndGivesThoseBytesAlone()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var response = DownloadTests.Download("/FileBox/Download.aspx?CID=" + DownloadTests.Stored(Content) + "&Sequence=0", site, 100, 199);
            Assert.AreEqual(206, (int)response.StatusCode);
            Assert.AreEqual("bytes 100-199/23456", response.Headers["Content-Range"].Trim());
            CollectionAssert.AreEqual(Content.Skip(100).Take(100).ToArray(), DownloadTests.Body(response));
        }
    }
}
