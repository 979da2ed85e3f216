using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>297 ProcessMail/mailagent.aspx (ProcessMail_MailAgent): a delegate for the user's process mails set, shown and cancelled.</summary>
    [TestFixture]
    public class MailAgentTests
    {
        const string Page = "/ProcessMail/mailagent.aspx";

        [Test]
        public void SetsShowsAndCancelsADelegate()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get(Page));
            var fields = new NameValueCollection { { "Text1", "系统管理员" }, { "BTime", "2024-01-01" }, { "Text2", "08:00" }, { "ETime", "2030-01-01" }, { "Text3", "18:00" }, { "Meg", "出差" } };
            StringAssert.Contains("window.close()", Site.Text(site.PostBack(Page, page, "Button1", "设置代理", fields)));
            page = Site.Text(site.Get(Page));
            StringAssert.Contains("value=\"出差\"", page);
            StringAssert.Contains("CheckSet(true)", page);
            StringAssert.Contains("流程已经被终止", Site.Text(site.PostBack(Page, page, "Button2", "取消代理")));
            StringAssert.DoesNotContain("CheckSet(true)", Site.Text(site.Get(Page)));
        }
    }
}
