using System;
using System.Data.SqlClient;
using System.IO;
using System.Text;
using NUnit.Framework;
using static ZaltaTro.ClTo_A;

namespace Web.Tests
{
    /// <summary>Blog/MyArticle.aspx?CID= (written; 046's class), the 全文 of a box's articles: 088's and 259's 更多, 046's 全文.</summary>
    [TestFixture]
    public class MyArticleTests
    {
        [Test]
        public void TheOrganisationsMoreShowsItsArticlesInFull()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long org = Convert.ToInt64(Data.AddCategory(0, "全文部门", "mireMexOrg").Rows[0]["ID"]);
            long news = Convert.ToInt64(Data.AddCategory(org, "部门新闻", "mireMexOrgNews").Rows[0]["ID"]);
            Article(news, "新闻一", "<p>第一篇的正文</p>");
            Article(news, "新闻二", "<p>第二篇的正文</p>");
            StringAssert.Contains("<a href='../Blog/MyArticle.aspx?CID=" + org + "'", Site.Text(site.Get("/MisFrame/organization.aspx?CID=" + org)));
            string page = Site.Text(site.Get("/Blog/MyArticle.aspx?CID=" + org));
            StringAssert.Contains("新闻一", page);
            StringAssert.Contains("<p>第一篇的正文</p>", page);
            StringAssert.Contains("<p>第二篇的正文</p>", page);
        }

        /// <summary>An .htm entry of that folder with its text (gb2312, as 159 reads it), stored as the program stores a file.</summary>
        internal static long Article(long folder, string subject, string html)
        {
            var add = new Cls_AddFile { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "新建", ToFolderID = folder, Subject = subject, Suffix = ".htm", Author = "test", FileDate = DateTime.Now.ToString() };
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            using (cn)
            {
                cn.Open();
                long id = Convert.ToInt64(add.AddFile(ref cn).Rows[0]["ID"]);
                ZaltaTro.ClToMod.rsToBin(new MemoryStream(Encoding.GetEncoding("gb2312").GetBytes(html)), id, Data.Admin, ".htm", "Files", cn, "", 0);
                return id;
            }
        }
    }
}
