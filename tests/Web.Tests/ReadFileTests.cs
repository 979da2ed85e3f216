using System;
using System.Data.SqlClient;
using System.IO;
using System.Text;
using NUnit.Framework;
using ZaltaTro;

namespace Web.Tests
{
    /// <summary>
    /// 231 File/ReadFile.aspx (Web_Control_ReadFile), the page the desktop's notices link: an entry's files, an
    /// .html/.txt body shown in the page, the other files as download links.
    /// </summary>
    [TestFixture]
    public class ReadFileTests
    {
        [Test]
        public void TheEntrysPageShowsItsBodyAndLinksItsOtherFile()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 8);
            long folder = Convert.ToInt64(Data.AddCategory(0, "公告" + name, "").Rows[0]["ID"]);
            long notice = Data.AddFile(folder, "通知" + name);
            Store(notice, "<p>正文" + name + "</p>", 0);
            Store(notice, "附件", 1);
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/Web/Control/readfile.aspx?CID=" + notice));
            StringAssert.Contains("<Div class=\"data\"><p>正文" + name + "</p></Div>", page);
            StringAssert.Contains("<b class='cBlue'>通知" + name + "</b>", page);
            StringAssert.Contains("<a href='Download.aspx?CID=" + notice + "&Sequence=1&sv=127.0.0.1,1433&db=quatatix' class='cBlue'>点击下载</a>", page);
            // Read as the guest, in the user's session, which stays his: File/ReadFile.aspx gives him the body.
            CollectionAssert.AreEqual(Encoding.GetEncoding("gb2312").GetBytes("<p>正文" + name + "</p>"), DownloadTests.Body(site.Get("/File/ReadFile.aspx?CID=" + notice)));
        }

        [Test]
        public void AnEmptyBodyIsNotShown()
        {
            long empty = Data.AddFile(0, "空白");
            Store(empty, "", 0);
            string page = Site.Text(new Site().Get("/Web/Control/readfile.aspx?CID=" + empty));
            StringAssert.Contains("<div id=\"pagediv\"><Div class=\"\"><Div class=\"soft_down\"><ol></ol></Div></Div></div>", page);
        }

        /// <summary>A first file of no text suffix (none, or a part of one) is linked for download, not read into the page.</summary>
        [Test]
        public void AFirstFileOfNoTextSuffixIsLinkedNotShown()
        {
            foreach (string suffix in new[] { "", ".h" })
            {
                long entry = Data.AddFile(0, "说明", suffix: suffix);
                Store(entry, "正文" + entry, 0, suffix);
                string page = Site.Text(new Site().Get("/Web/Control/readfile.aspx?CID=" + entry));
                StringAssert.DoesNotContain("正文" + entry, page);
                StringAssert.Contains("<a href='Download.aspx?CID=" + entry + "&Sequence=0&", page);
            }
        }

        /// <summary>Stores the text (gb2312), of the suffix given, as the entry's content (0) or its extra file, as the program stores a file: through filetemp and WriteFile.</summary>
        static void Store(long id, string text, short sequence, string suffix = ".html")
        {
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var content = new MemoryStream(Encoding.GetEncoding("gb2312").GetBytes(text));
                ClToMod.rsToBin(content, id, Data.Admin, suffix, sequence == 0 ? "Files" : "Files_Ext", cn, "", sequence);
            }
        }
    }
}
