using System;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 130 File/ExchangeZW.aspx?TypeX=&amp;ItemID=&amp;SequenceX= (it sends itself on with an UploadID), an entry's body,
    /// attachment or the box's photo replaced by the file uploaded; linked by 341's card (../file/ExchangeZW.aspx),
    /// 172's lists and 258's desktop photo (../File/ExchangeZW.aspx).
    /// </summary>
    [TestFixture]
    public class ExchangeZWTests
    {
        [Test]
        public void ReplacesABodyAndAnAttachment()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long first = Data.AddFile(0, "正文" + Guid.NewGuid().ToString("N").Substring(0, 6)), second = Data.AddFile(0, "附件");
            byte[] body = { 1, 2, 3, 4 }, attachment = { 9, 8, 7 };
            StringAssert.Contains("window.returnValue=" + first + ";", Upload(site, "TypeX=Files_Ext&ItemID=" + first + "&SequenceX=0", "a.doc", body, "(文件正文)"));
            StringAssert.Contains("window.returnValue=" + second + ";", Upload(site, "TypeX=Files_Ext&ItemID=" + second + "&SequenceX=1", "b.txt", attachment, "(文件附件, 顺序:1)"));
            CollectionAssert.AreEqual(body, Download(site, first, 0));
            // The body is of the new file's type.
            StringAssert.EndsWith(".doc", FileName(site, first));
            CollectionAssert.AreEqual(attachment, Download(site, second, 1));
        }

        [Test]
        public void AFileWithoutAnExtensionReplacesTheBody()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long entry = Data.AddFile(0, "说明");
            byte[] body = { 5, 6 };
            StringAssert.Contains("window.returnValue=" + entry + ";", Upload(site, "TypeX=Files_Ext&ItemID=" + entry + "&SequenceX=0", "README", body, "(文件正文)"));
            CollectionAssert.AreEqual(body, Download(site, entry, 0));
        }

        [Test]
        public void WithoutAFileItAsksForOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("alert('请选择本地一个文件')", Upload(site, "TypeX=Files_Ext&ItemID=" + Data.AddFile(0, "无") + "&SequenceX=0", "", new byte[0], "(文件正文)"));
        }

        [Test]
        public void ReplacesTheBoxPhotoAndMakesItsThumbnails()
        {
            var site = new Site();
            site.LoginAsAdmin();
            Data.AddCategory(0, "admin", "mireMexUser,admin"); // his info box (none yet: made)
            long box = Data.BoxOf(Data.Admin, "admin");
            byte[] png = Convert.FromBase64String("iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mP8z8BQDwAEhQGAhKmMIQAAAABJRU5ErkJggg==");
            // 258's desktop photo: TypeX=Files_Pic, the box's extra 1.
            StringAssert.Contains("window.returnValue=" + box + ";", Upload(site, "TypeX=Files_Pic&ItemID=" + box + "&BatchX=0&SequenceX=1", "me.png", png, "(个人照片)"));
            CollectionAssert.AreEqual(png, Download(site, box, 1));
            using (var thumb = site.Get("/User/face/UF" + Data.Admin + "_150X150.jpeg")) Assert.AreEqual(HttpStatusCode.OK, thumb.StatusCode);
        }

        /// <summary>As the card opens it, on to the page with its UploadID, then the form with the file and Button1's postback.</summary>
        static string Upload(Site site, string query, string name, byte[] content, string typeName)
        {
            string path = Site.Follow("/file/ExchangeZW.aspx?" + query, site.Get("/file/ExchangeZW.aspx?" + query));
            StringAssert.IsMatch("^/File/ExchangeZW\\.aspx\\?.*&UploadID=", path);
            string page = Site.Text(site.Get(path));
            StringAssert.Contains(typeName, page);
            return Site.Text(site.PostFile(path, page, "File1", name, content, new NameValueCollection { { "__EVENTTARGET", "Button1" }, { "__EVENTARGUMENT", "Click" } }));
        }

        /// <summary>The name the download of entry <paramref name="id"/>'s body gives (its subject and type).</summary>
        internal static string FileName(Site site, long id)
        {
            using (var response = site.Get("/File/Download.aspx?CID=" + id + "&Sequence=0")) return HttpUtility.UrlDecode(response.Headers["Content-Disposition"]);
        }

        static byte[] Download(Site site, long id, int sequence)
        {
            using (var response = site.Get("/File/Download.aspx?CID=" + id + "&Sequence=" + sequence))
            using (var body = new MemoryStream())
            {
                Assert.AreEqual(HttpStatusCode.OK, response.StatusCode);
                response.GetResponseStream().CopyTo(body);
                return body.ToArray();
            }
        }
    }
}
