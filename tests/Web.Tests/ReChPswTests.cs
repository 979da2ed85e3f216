using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>356 ProcessMail/rechpsw.aspx: the user's password asked again before a workflow action.</summary>
    [TestFixture]
    public class ReChPswTests
    {
        static string Confirm(string password)
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/ProcessMail/rechpsw.aspx"));
            return Site.Text(site.PostBack("/ProcessMail/rechpsw.aspx", page, "Button1", "确定", new NameValueCollection { { "Password1", password } }));
        }

        [Test]
        public void TheRightPasswordConfirms() { StringAssert.Contains("parent.returnValue='True';parent.closeWin();", Confirm("admin")); }

        [Test]
        public void AWrongPasswordIsRefused()
        {
            string answer = Confirm("wrong");
            StringAssert.Contains("alert('密码错误！')", answer);
            StringAssert.DoesNotContain("returnValue", answer);
        }
    }
}
