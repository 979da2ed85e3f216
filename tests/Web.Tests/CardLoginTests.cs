using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>132 BankCard/CardLogin.aspx, the bank-card module's own login: its DES-coded CardLogin cookie, then the module's frame.</summary>
    [TestFixture]
    public class CardLoginTests
    {
        static System.Net.HttpWebResponse LogIn(Site site, string password)
        {
            string page = Site.Text(site.Get("/BankCard/CardLogin.aspx"));
            return site.PostBack("/BankCard/CardLogin.aspx", page, "__EVENTTARGET", "Button1", new NameValueCollection { { "Text1", "admin" }, { "Text2", password } });
        }

        [Test]
        public void TheRightPasswordOpensTheModule()
        {
            var site = new Site();
            string frame = Site.Follow("/BankCard/CardLogin.aspx", LogIn(site, "admin"));
            Assert.AreEqual("/BankCard/CardManagement.aspx", frame);
            Assert.IsNotNull(site.Cookie("CardLogin"));
            StringAssert.Contains("src=\"CardSearch.aspx\"", Site.Text(site.Get(frame)));
        }

        [Test]
        public void TheCookieHoldsNoDatabaseAccount()
        {
            var site = new Site();
            LogIn(site, "admin").Close();
            var cookie = System.Web.HttpUtility.ParseQueryString(site.Cookie("CardLogin"));
            Assert.IsNull(cookie["SerRoleName"] ?? cookie["SerRolePsw"]);
        }

        [Test]
        public void AWrongPasswordIsRefused()
        {
            StringAssert.Contains("alert('登录失败')", Site.Text(LogIn(new Site(), "wrong")));
        }
    }
}
