using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>249 ProcessMail/ProcessModel_Edit.aspx (ProcessMail_ProcessModel_Edit): a flow template made, then edited.</summary>
    [TestFixture]
    public class ProcessModelEditTests
    {
        [Test]
        public void MakesATemplateThenRenamesIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "模板" + Guid.NewGuid().ToString("N").Substring(0, 6);
            const string Page = "/ProcessMail/ProcessModel_Edit.aspx";
            string edit;
            using (var made = site.PostBack(Page, Site.Text(site.Get(Page)), "OK", "新建模板", new NameValueCollection { { "Name", name }, { "Ower", "0" } }))
                edit = made.Headers["Location"];
            StringAssert.Contains("ProcessModel_Edit.aspx?type=edit&pmid=", edit);
            edit = "/ProcessMail/" + edit.Substring(edit.LastIndexOf('/') + 1);
            string page = Site.Text(site.Get(edit));
            StringAssert.Contains("value=\"" + name + "\"", page);
            StringAssert.Contains("SubmitTpl", Site.Text(site.PostBack(edit, page, "OK", "确认修改", new NameValueCollection { { "Name", name + "改" }, { "Ower", "0" } })));
            StringAssert.Contains("value=\"" + name + "改\"", Site.Text(site.Get(edit)));
            // 295's list (ProcessMail_MailTplList) shows it among the shared ones, with its edit link.
            StringAssert.Contains("ProcessModel_Edit.aspx?type=edit&pmid=", site.Ajax("ProcessMail_MailTplList,Web", "GetULHtml", "[0, 0, 0, true]"));
        }

        [Test]
        public void SavesAMailsStepsAsATemplate()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "请会签");
            string path = "/ProcessMail/ProcessModel_Edit.aspx?type=save&Mid=" + Data.AddMailTo(mail, Data.Admin, "会签").Rows[0]["MailID"], page = Site.Text(site.Get(path));
            StringAssert.Contains("存为流程模板", page);
            string name = "会签" + mail;
            StringAssert.Contains("<script>window.close();</script>", Site.Text(site.PostBack(path, page, "OK", "存为模板", new NameValueCollection { { "Name", name }, { "Ower", "0" } })));
            string list = System.Text.RegularExpressions.Regex.Unescape(site.Ajax("ProcessMail_MailTplList,Web", "GetULHtml", "[0, 0, 0, true]"));
            string pmid = System.Text.RegularExpressions.Regex.Match(list, "MtplClick\\((\\d+)\\)\"><font color=\"black\">" + name + "<").Groups[1].Value;
            Assert.IsNotEmpty(pmid, list);
            StringAssert.Contains("-收件人(会签)</option>", Site.Text(site.Get("/ProcessMail/processmail_bdedit.aspx?PMID=" + pmid)));
        }
    }
}
