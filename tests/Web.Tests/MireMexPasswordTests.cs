using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>364 UserManager/mireMexPassword.aspx: the logged-in user changes his own password (a user the test registers).</summary>
    [TestFixture]
    public class MireMexPasswordTests
    {
        const string Page = "/UserManager/mireMexPassword.aspx";

        static string Change(Site site, string old, string password, string confirm)
        {
            string page = Site.Text(site.Get(Page));
            return Site.Text(site.PostBack(Page, page, "Button1", "确定", new NameValueCollection { { "Password1", old }, { "Password2", password }, { "Password3", confirm } }));
        }

        [Test]
        public void TheNewPasswordLogsIn()
        {
            Data.Register("old1", out string name);
            var site = new Site();
            site.Login(name, "old1");
            StringAssert.Contains(name, Site.Text(site.Get(Page)));
            StringAssert.Contains("alert('密码修改成功');", Change(site, "old1", "new1", "new1"));
            StringAssert.Contains("parent.closeWin();", new Site().Login(name, "new1"));
        }

        [Test]
        public void AWrongOldPasswordOrAnotherConfirmationIsRefused()
        {
            Data.Register("old1", out string name);
            var site = new Site();
            site.Login(name, "old1");
            StringAssert.Contains("alert('你输入的原密码错误,请重新输入!');", Change(site, "wrong", "new1", "new1"));
            StringAssert.Contains("alert('你输入的新密码与新密码确认不相符,请重新输入!');", Change(site, "old1", "new1", "new2"));
            StringAssert.Contains("parent.closeWin();", new Site().Login(name, "old1"));
        }
    }
}
