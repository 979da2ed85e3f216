using System;
using System.Linq;
using System.Net;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>290 File/Append_Attach.aspx (TypeX File or Mail, ItemID, BatchX), the dialog that uploads an attachment to a file or a mail.</summary>
    [TestFixture]
    public class AppendAttachTests
    {
        [Test]
        public void AppendsTwoAttachmentsToAFile()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "报告");
            byte[] first = Enumerable.Range(0, 3000).Select(i => (byte)i).ToArray(), second = { 1, 2, 3 };
            Assert.AreEqual("<Script>parent.refreshPgee();</Script>", Upload(site, "TypeX=File&ItemID=" + file, "附件一", "a.bin", first));
            // No title: the code takes the file's name.
            Assert.AreEqual("<Script>parent.refreshPgee();</Script>", Upload(site, "TypeX=File&ItemID=" + file, "", "C:\\docs\\b.txt", second));
            CollectionAssert.AreEqual(first, Download(site, file, 1));
            CollectionAssert.AreEqual(second, Download(site, file, 2));
        }

        [Test]
        public void AppendsAFileWhoseNameHasNoExtension()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "报告");
            Assert.AreEqual("<Script>parent.refreshPgee();</Script>", Upload(site, "TypeX=File&ItemID=" + file, "", "C:\\docs\\README", new byte[] { 7, 8 }));
            CollectionAssert.AreEqual(new byte[] { 7, 8 }, Download(site, file, 1));
        }

        [Test]
        public void AppendsAnAttachmentToAMailBatch()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "邮件");
            Assert.AreEqual("<Script>parent.refreshPgee();</Script>", Upload(site, "TypeX=Mail&ItemID=" + mail + "&BatchX=1", "附件", "c.doc", new byte[] { 9, 9 }));
        }

        [Test]
        public void AFileWithAnEmptyAttachmentIsListedInItsFolder()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = AddCategoryTests.Category(site), file = UpdatafileTests.Upload(site, folder, "报告.txt", new byte[] { 65 });
            Assert.AreEqual("<Script>parent.refreshPgee();</Script>", Upload(site, "TypeX=File&ItemID=" + file, "空附件", "empty.txt", new byte[0]));
            // 027's list of the folder links the file's attachments (size 0).
            HttpWebResponse list = site.Get("/File/FileList.aspx?SV=127.0.0.1%2c1433&DB=quatatix&CID=" + folder);
            Assert.AreEqual(HttpStatusCode.OK, list.StatusCode);
            StringAssert.Contains("附件:", Site.Text(list));
        }

        /// <summary>As the card pages open it (../file/Append_Attach.aspx), on to the page with its UploadID, then the form with the file.</summary>
        static string Upload(Site site, string query, string subject, string name, byte[] content)
        {
            string path = Site.Follow("/file/Append_Attach.aspx?" + query, site.Get("/file/Append_Attach.aspx?" + query));
            StringAssert.IsMatch("^/TWInfoManagement/Append_Attach\\.aspx\\?.*&UploadID=", path);
            string page = Site.Text(site.Get(path));
            return Site.Text(site.PostFile(path, page, "file", name, content, new System.Collections.Specialized.NameValueCollection { { "subject", subject } }));
        }

        static byte[] Download(Site site, long id, int sequence)
        {
            using (var response = site.Get("/File/Download.aspx?CID=" + id + "&Sequence=" + sequence))
            using (var body = new System.IO.MemoryStream())
            {
                Assert.AreEqual(HttpStatusCode.OK, response.StatusCode);
                response.GetResponseStream().CopyTo(body);
                return body.ToArray();
            }
        }
    }
}
