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

        [Test]
        public void StaffAddedToTheSalesOrSupportGroupAreListedThereOnceOnline()
        {
            var admin = new Site();
            admin.LoginAsAdmin();
            string key = Guid.NewGuid().ToString("N").Substring(0, 6);
            int sales = AddRegUserTests.Register(admin, "xs" + key, "", "销售经理", "");
            int support = AddRegUserTests.Register(admin, "js" + key, "", "工程师", "");
            // the seeded groups, empty, on 042's member page; each user added to his
            string groups = Site.Text(admin.Get("/UserManager/membermanage2.aspx"));
            StringAssert.Contains("<option value=\"50044\">销售  (销售)  [在线销售咨询]</option>", groups);
            StringAssert.Contains("<option value=\"50043\">技术  (技术)  [在线技术支持]</option>", groups);
            const string members = "UserManager_MemberManage2,Web";
            StringAssert.Contains("\"value\":\"ok\"", admin.Ajax(members, "AddUser", "[50044," + sales + "]"));
            StringAssert.Contains("\"value\":\"ok\"", admin.Ajax(members, "AddUser", "[50043," + support + "]"));
            var guest = new Site();
            StringAssert.DoesNotContain("<li id=\"" + sales + "\"", Site.Text(guest.Get(Page)));
            foreach (string login in new[] { "xs" + key, "js" + key })
            {
                // online as the main frame makes one (041 manage.aspx's LoginIn)
                var user = new Site();
                StringAssert.Contains("parent.closeWin();", user.Login(login, "pw"));
                user.Get("/MisFrame/manage.aspx").Close();
                user.Ajax("MisFrame_Manage,WebCs", "LoginIn_gLPETotal", "[]");
            }
            string xs = Site.Text(guest.Get(Page)), js = Site.Text(guest.Get("/ChatNew/WebServiceEntrance.aspx?type=JS"));
            StringAssert.Contains("<li id=\"" + sales + "\" class=\"mouseoutli\"", xs);
            StringAssert.Contains("<b>用户xs" + key + "</b>－－销售经理</li>", xs);
            StringAssert.DoesNotContain("<li id=\"" + support + "\"", xs);
            StringAssert.Contains("<b>用户js" + key + "</b>－－工程师</li>", js);
            StringAssert.DoesNotContain("<li id=\"" + sales + "\"", js);
            // out again: the page's other test finds nobody online
            admin.Ajax(members, "DelUser", "[50044," + sales + "]");
            admin.Ajax(members, "DelUser", "[50043," + support + "]");
        }
    }
}
