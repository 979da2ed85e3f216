using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 080 ChatNew/WebServiceEntrance.aspx?type=XS|JS, the online consulting for a visitor (the guest): who of the sales (group
    /// 50044) or support (50043) people is online, and a message left, filed in folder 1279 or 1280. Reached by its address.
    /// </summary>
    [TestFixture]
    public class WebServiceEntranceTests
    {
        const string Page = "/ChatNew/WebServiceEntrance.aspx?type=XS";

        static string Leave(Site site, string page, string subject, string content) =>
            Site.Text(site.PostBack(Page, page, "Button3", "提交留言", new NameValueCollection { { "TextBoxSubject", subject }, { "TextBoxContent", content } }));

        static object Sql(string sql)
        {
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                return new SqlCommand(sql, cn).ExecuteScalar();
            }
        }

        [Test]
        public void AVisitorLeavesAMessageInTheSalesFolderButNotWithoutASubject()
        {
            // The program's sales folder (1279), made once in the test database.
            object folder = Data.AddCategory(0, "销售留言", "").Rows[0]["ID"];
            Sql("update Catalog set ID = 1279 where ID = " + folder + " and not exists (select 1 from Catalog where ID = 1279)");
            var site = new Site();
            string page = Site.Text(site.Get(Page));
            StringAssert.Contains("<h3 id=\"wstype\">在线销售咨询</h3>", page);
            StringAssert.Contains("<ul id=\"ollist\"><li>抱歉，暂时没有在线人员！</li></ul>", page);
            StringAssert.Contains("alert('请填写主题！');", Leave(site, page, " ", "多少钱"));
            string subject = "问价格" + Guid.NewGuid().ToString("N").Substring(0, 6);
            StringAssert.StartsWith("<script>alert('留言成功！');window.close();</script>", Leave(site, page, subject, "多少钱"));
            Assert.AreEqual("来访者", Sql("select Author from Catalog where PID = 1279 and Subject = '" + subject + "'"));
        }
    }
}
