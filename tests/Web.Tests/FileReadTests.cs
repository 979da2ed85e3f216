using System;
using System.Data.SqlClient;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;
using ZaltaTro;

namespace Web.Tests
{
    /// <summary>
    /// 229 File/ReadFile.aspx (File_ReadFile): an entry's stored content (CID, CID|Sequence or CID and Sequence), under
    /// the spellings the pages link it by; 257 File/openFile.aspx, the window that shows it inline under the entry's subject.
    /// </summary>
    [TestFixture]
    public class FileReadTests
    {
        static readonly byte[] Body = Encoding.GetEncoding("gb2312").GetBytes("<p>正文</p>");
        static readonly byte[] Picture = Convert.FromBase64String("R0lGODlhAQABAIAAAAAAAP///yH5BAEAAAAALAAAAAABAAEAAAIBRAA7");

        [Test]
        public void EachLinkGivesTheEntrysContent()
        {
            long id = Stored("照片");
            var site = new Site();
            site.LoginAsAdmin();
            foreach (string link in new[] { "/file/readfile.aspx?CID=" + id, "/File/readfile.aspx?CID=" + id + "|0" })
                CollectionAssert.AreEqual(Body, Bytes(site.Get(link)), link);
            foreach (string link in new[] { "/File/ReadFile.aspx?CID=" + id + "&Sequence=1", "/file/ReadFile.aspx?CID=" + id + "|1" })
                CollectionAssert.AreEqual(Picture, Bytes(site.Get(link)), link);
        }

        [Test]
        public void OpenFileShowsThePictureInlineUnderTheSubject()
        {
            long id = Stored("照片");
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/File/openFile.aspx?sv=127.0.0.1,1433&db=quatatix&cid=" + id + "|1"));
            StringAssert.Contains("<title>照片</title>", page);
            string src = HttpUtility.HtmlDecode(Regex.Match(page, "<iframe src=\"([^\"]*)\"").Groups[1].Value);
            var response = site.Get("/File/" + src);
            StringAssert.StartsWith("inline;", response.Headers["Content-Disposition"]);
            CollectionAssert.AreEqual(Picture, Bytes(response));
        }

        [Test]
        public void AnEntryWithoutContentGivesOneEmptyByte()
        {
            long id = Data.AddFile(0, "空");
            var site = new Site();
            site.LoginAsAdmin();
            CollectionAssert.AreEqual(new byte[] { 0 }, Bytes(site.Get("/File/ReadFile.aspx?CID=" + id)));
        }

        /// <summary>A new entry with its body (Files) and a picture (Files_Ext 1), stored as the program stores a file (rsToBin).</summary>
        static long Stored(string subject)
        {
            long id = Data.AddFile(0, subject);
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                ClToMod.rsToBin(new MemoryStream(Body), id, Data.Admin, ".html", "Files", cn, "", 0);
                ClToMod.rsToBin(new MemoryStream(Picture), id, Data.Admin, ".gif", "Files_Ext", cn, "", 1);
            }
            return id;
        }

        static byte[] Bytes(HttpWebResponse response)
        {
            using (response)
            using (var body = new MemoryStream())
            {
                Assert.AreEqual(200, (int)response.StatusCode, response.ResponseUri.ToString());
                response.GetResponseStream().CopyTo(body);
                return body.ToArray();
            }
        }
    }
}
