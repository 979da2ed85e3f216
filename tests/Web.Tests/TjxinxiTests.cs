using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using NUnit.Framework;
using ZaltaTro;

namespace Web.Tests
{
    /// <summary>226 Property/tjxinxi.aspx?CID=: what lies under a category, and its folders or sub-categories counted by year.</summary>
    [TestFixture]
    public class TjxinxiTests
    {
        /// <summary>A category holding two folders, a file in each (one with 3000 bytes of content); gives its ID.</summary>
        static long Category()
        {
            long cid = Convert.ToInt64(Data.AddCategory(0, "统计" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]);
            for (int i = 1; i <= 2; i++)
            {
                long folder = Convert.ToInt64(Data.AddCategory(cid, "案卷" + i, "", suffix: "#Folder").Rows[0]["ID"]);
                long file = Data.AddFile(folder, "文件" + i);
                if (i == 1)
                    using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
                    {
                        cn.Open();
                        byte[] content = new byte[3000];
                        ClToMod.rsToBin(ref content, file, Data.Admin, ".html", "Files", cn);
                    }
            }
            return cid;
        }

        static string Path(long cid) { return "/Property/tjxinxi.aspx?CID=" + cid; }

        [Test]
        public void ShowsTheFoldersFilesAndSizeUnderTheCategory()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get(Path(Category())));
            StringAssert.Contains("<span id=\"FolderCount\">2</span>", page);
            StringAssert.Contains("<span id=\"ArchiveCount\">2</span>", page);
            StringAssert.Contains("<span id=\"CategoryCounts\">0</span>", page);
            StringAssert.Contains("<span id=\"Size\">2.93 KB</span>", page);
        }

        [Test]
        public void CountsTheFoldersBySecurityLevelAndYear()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Category();
            string page = Site.Text(site.Get(Path(cid)));
            page = Site.Text(site.PostBack(Path(cid), page, "Button1", "统计", new NameValueCollection { { "TP", "RadioButton2" }, { "TM", "RadioButton4" } }));
            StringAssert.Contains("按密级分年度统计结果", page);
            StringAssert.IsMatch("<td><span>1</span></td><td>" + DateTime.Now.Year + "</td><td>公开</td><td>2</td>", page);
        }

        [Test]
        public void AWrongDateIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Category();
            string page = Site.Text(site.Get(Path(cid)));
            page = Site.Text(site.PostBack(Path(cid), page, "Button1", "统计", new NameValueCollection { { "TP", "RadioButton2" }, { "TM", "RadioButton5" }, { "TextBox1", "" }, { "Text2", "不是日期" }, { "Text3", "2030-1-1" } }));
            StringAssert.StartsWith("<script>alert(\"输入的日期格式不正确!\");</script>", page);
        }
    }
}
