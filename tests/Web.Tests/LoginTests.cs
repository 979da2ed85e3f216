using System.Collections.Specialized;
using System.Net;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// The login path: the server's root (on to the site's virtual directory), the site's root, 183 MisFrame/login.aspx (which sends to the login page of the
    /// cookie's LoginType), 036 UsbKey/PassWLogin.aspx (password and check code), 289 validate.aspx
    /// (the check-code image; the code kept in the session), 202 UsbKey/USBKeyLogin.aspx, on to the main frame.
    /// </summary>
    [TestFixture]
    public class LoginTests
    {
        [Test]
        public void TheSiteOpensOnTheLoginPage()
        {
            var root = (HttpWebRequest)WebRequest.Create(Site.Root.Substring(0, Site.Root.Length - Site.Dir.Length) + "/");
            root.AllowAutoRedirect = false;
            using (var r = (HttpWebResponse)root.GetResponse()) Assert.AreEqual(Site.Root + "/", r.Headers["Location"]);
            var site = new Site();
            StringAssert.Contains("url=MisFrame/login.aspx", Site.Text(site.Get("/")));
            string path = Site.Follow("/MisFrame/login.aspx", site.Get("/MisFrame/login.aspx"));
            Assert.AreEqual("/UsbKey/PassWLogin.aspx", path);
            StringAssert.Contains("<img src=\"../validate.aspx\"", Site.Text(site.Get(path)));
        }

        [Test]
        public void TheAdministratorLogsInAndReachesTheMainFrameWithHisName()
        {
            var site = new Site();
            string page = site.Login("admin", "admin");
            StringAssert.Contains("parent.closeWin();", page);
            StringAssert.Contains("function closeWin() { location.href = \"../MisFrame/manage.aspx\"; }", page);
            StringAssert.Contains("LoginType=UserPsw", site.Cookie("login"));
            StringAssert.Contains("src=\"Top.aspx\"", Site.Text(site.Get("/MisFrame/manage.aspx")));
            StringAssert.Contains("系统管理员", Site.Text(site.Get("/MisFrame/Top.aspx")));
        }

        [Test]
        public void AWrongPasswordGetsThePagesOwnMessage()
        {
            string page = new Site().Login("admin", "wrong");
            StringAssert.Contains("alert(\"用户名或密码错误\");", page);
            StringAssert.DoesNotContain("closeWin();", page);
        }

        [Test]
        public void AWrongCheckCodeGetsItsOwnMessage()
        {
            var site = new Site();
            string page = site.Login("admin", "admin", "x");
            StringAssert.Contains("alert(\"验证码错误\");", page);
            Assert.IsNull(site.Cookie("login"));
        }

        [Test]
        public void TheCheckCodeImageIsAGifOfFourDigitsThatNoCookieHolds()
        {
            var site = new Site();
            HttpWebResponse r = site.Get("/validate.aspx");
            StringAssert.StartsWith("image/gif", r.ContentType.ToLowerInvariant());
            StringAssert.IsMatch("^[0-9]{4}$", Site.ReadCode(r));
            Assert.IsNull(site.Cookie("CheckCode"));
        }

        [Test]
        public void TheLoginPageRemembersTheUserName()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("<input name=\"User_Name\" id=\"User_Name\" type=\"text\" value=\"admin\" />", Site.Text(site.Get("/UsbKey/PassWLogin.aspx")));
        }

        [Test]
        public void OpeningTheLoginAgainEndsTheSession()
        {
            var site = new Site();
            site.LoginAsAdmin();
            site.Get("/MisFrame/login.aspx").Close();
            StringAssert.DoesNotContain("src=\"Top.aspx\"", Site.Text(site.Get("/MisFrame/manage.aspx")));
        }

        [Test]
        public void AUsbKeyLoginCookieLeadsToTheUsbKeyLogin()
        {
            var site = new Site();
            site.SetCookie("login", "LoginType=UsbKey");
            Assert.AreEqual("/UsbKey/USBKeyLogin.aspx", Site.Follow("/MisFrame/login.aspx", site.Get("/MisFrame/login.aspx")));
        }

        [Test]
        public void AUsbKeyLoginWithoutTheKeysControlSaysSo()
        {
            var site = new Site();
            const string path = "/UsbKey/USBKeyLogin.aspx";
            string page = Site.Text(site.Get(path));
            var fields = new NameValueCollection { { "Text1", "admin" }, { "PinStr", "none" }, { "__EVENTARGUMENT", "Click" } };
            StringAssert.Contains("alert(\"加载控件失败!\");", Site.Text(site.PostBack(path, page, "__EVENTTARGET", "Button1", fields)));
        }

        [Test]
        public void TheLoginCookieHoldsNoRoleAccountAndNoScriptReadsIt()
        {
            // 036's password login and 183's desktop login: the user's own login is kept, the database's role account is not; page scripts don't read it.
            var site = new Site();
            site.LoginAsAdmin();
            Assert.IsNull(HttpUtility.ParseQueryString(site.Cookie("login"))["x4"]);
            using (var r = new Site().Get("/MisFrame/login.aspx?lgt=MM&x1=admin&x2=admin"))
            {
                Assert.IsNull(HttpUtility.ParseQueryString(r.Cookies["login"].Value)["x4"]);
                Assert.IsTrue(r.Cookies["login"].HttpOnly);
            }
        }

        [Test]
        public void TheDesktopLoginWithoutAServerTakesTheSitesOwn()
        {
            // 003 loginCls's login sends no server, database or role login: those of SysInitVal.ini.
            Assert.AreEqual("/MisFrame/manage.aspx", Site.Follow("/MisFrame/login.aspx", new Site().Get("/MisFrame/login.aspx?lgt=MM&x1=admin&x2=admin")));
        }
    }
}
