using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>155 ProcessMail/ProcessModel/save.aspx?type=add|edit|save, the dialog that saves a process-mail flow template.</summary>
    [TestFixture]
    public class ProcessModelSaveTests
    {
        [Test]
        public void AddsAndEditsTemplates()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "审批" + Guid.NewGuid().ToString("N").Substring(0, 6);
            string page = Site.Text(site.Get("/ProcessMail/ProcessModel/save.aspx?type=add"));
            StringAssert.Contains("新建流程模板", page);
            StringAssert.DoesNotContain("MailToList", page);
            // An owner no user has: the template is shared (Prop 0).
            StringAssert.Contains("dialogArguments.ExpMailTpl1(0,1,true);", Save(site, "/ProcessMail/ProcessModel/save.aspx?type=add", page, name, "无此人"));
            StringAssert.Contains("dialogArguments.ExpMailTpl1(2,1,true);", Save(site, "/ProcessMail/ProcessModel/save.aspx?type=add", page, name + "个人", "本人"));
            long pmid = Scalar("select PMID from ProcessModel where Subject = @s", name);
            string edit = "/ProcessMail/ProcessModel/save.aspx?type=edit&PMid=" + pmid + "&PRop=0";
            page = Site.Text(site.Get(edit));
            StringAssert.Contains("修改流程模板", page);
            StringAssert.Contains("value=\"" + name + "\"", page);
            StringAssert.Contains("id=\"Ower\" type=\"text\" value=\"共享\"", page);
            string answer = Save(site, edit, page, name, "本人");
            StringAssert.Contains("dialogArguments.MovMailTpl(" + pmid + ");", answer);
            StringAssert.Contains("dialogArguments.ExpMailTpl1(2,1,true);", answer);
        }

        [Test]
        public void SavesAMailsStepsAsATemplate()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "请审批");
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "会签").Rows[0]["MailID"]);
            string path = "/ProcessMail/ProcessModel/save.aspx?type=save&Mid=" + mailId;
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("存为流程模板", page);
            StringAssert.Contains("ProcessModel_MailToList.aspx?cid=" + mail + "&amp;Bid=1", page);
            string name = "会签" + mail;
            StringAssert.Contains("<script>window.close();</script>", Save(site, path, page, name, "本人"));
            Assert.AreEqual(1, Scalar("select count(*) from ProcessMMailto where Process = '会签' and PMID = (select PMID from ProcessModel where Subject = @s)", name));
        }

        static string Save(Site site, string path, string page, string name, string owner)
        {
            return Site.Text(site.PostBack(path, page, "OK", "确定", new NameValueCollection { { "Name", name }, { "Tag", "公文" }, { "Ower", owner }, { "Author", "本人" }, { "Des", "" } }));
        }

        static long Scalar(string sql, string subject)
        {
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                return Convert.ToInt64(new SqlCommand(sql, cn) { Parameters = { new SqlParameter("@s", subject) } }.ExecuteScalar());
            }
        }
    }
}
