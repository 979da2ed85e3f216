using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>318 MisFrame/InfoPassword.aspx: the logged-in user changes his own password (a user the test registers).</summary>
    [TestFixture]
    public class PasswordTests
    {
        const string Page = "/MisFrame/InfoPassword.aspx";
        const string Refused = "alert('你的原密码或确认密码错误,无法跟改密码');";

        static string Change(Site site, string old, string password, string confirm)
        {
            string page = Site.Text(site.Get(Page));
            return Site.Text(site.PostBack(Page, page, "Button1", "确定", new NameValueCollection { { "YPSW", old }, { "NPSW", password }, { "QPSW", confirm } }));
        }

        static Site LoggedIn(string name, string password)
        {
            var site = new Site();
            StringAssert.Contains("parent.closeWin();", site.Login(name, password));
            return site;
        }

        [Test]
        public void TheNewPasswordLogsInAndTheOldOneIsRefused()
        {
            Data.Register("old1", out string name);
            var site = LoggedIn(name, "old1");
            // The top frame's link opens the page.
            StringAssert.Contains("onclick=\"window.open('InfoPassword.aspx'", Site.Text(site.Get("/MisFrame/Top.aspx")));
            StringAssert.Contains("alert('密码更新成功');", Change(site, "old1", "new1", "new1"));
            StringAssert.Contains("alert(\"用户名或密码错误\");", new Site().Login(name, "old1"));
            LoggedIn(name, "new1");
        }

        [Test]
        public void ASecondChangeInTheSameSessionStartsFromTheNewPassword()
        {
            Data.Register("old1", out string name);
            var site = LoggedIn(name, "old1");
            StringAssert.Contains("alert('密码更新成功');", Change(site, "old1", "new1", "new1"));
            StringAssert.Contains("alert('密码更新成功');", Change(site, "new1", "new2", "new2"));
            LoggedIn(name, "new2");
        }

        [Test]
        public void AWrongOldPasswordOrAnotherConfirmationChangesNothing()
        {
            Data.Register("old1", out string name);
            var site = LoggedIn(name, "old1");
            StringAssert.Contains(Refused, Change(site, "wrong", "new1", "new1"));
            StringAssert.Contains(Refused, Change(site, "old1", "new1", "new2"));
            LoggedIn(name, "old1");
        }
    }
}
