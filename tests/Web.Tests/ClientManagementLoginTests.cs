using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>148 Client_Management/Login.aspx, the client module's own login: its DES-coded CardLogin cookie, then CMSearch.aspx.</summary>
    [TestFixture]
    public class ClientManagementLoginTests
    {
        static System.Net.HttpWebResponse LogIn(Site site, string password, string user = "admin")
        {
            string page = Site.Text(site.Get("/Client_Management/Login.aspx"));
            return site.PostBack("/Client_Management/Login.aspx", page, "__EVENTTARGET", "Button1", new NameValueCollection { { "Text1", user }, { "Text2", password } });
        }

        [Test]
        public void TheRightPasswordSetsTheCookieAndOpensTheSearch()
        {
            var site = new Site();
            Assert.AreEqual("/Client_Management/CMSearch.aspx", Site.Follow("/Client_Management/Login.aspx", LogIn(site, "admin")));
            Assert.IsNotNull(site.Cookie("CardLogin"));
        }

        [Test]
        public void TheCookieHoldsNotThePasswordAsTyped()
        {
            var site = new Site();
            LogIn(site, "admin").Close();
            var cookie = System.Web.HttpUtility.ParseQueryString(site.Cookie("CardLogin"));
            Assert.AreNotEqual(cookie["UserName"], cookie["UserPsw"]); // admin's password is his name: coded alike, it is the password as typed
        }

        [Test]
        public void AWrongPasswordIsRefused()
        {
            var site = new Site();
            StringAssert.Contains("alert('登录失败')", Site.Text(LogIn(site, "wrong")));
            Assert.IsNull(site.Cookie("CardLogin"));
        }

        [Test]
        public void AnotherUsersLoginInTheSameSessionTakesHisRights()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.DoesNotContain("display:none", AddRoomButton(site));
            string user;
            Data.Register("pw", out user);
            LogIn(site, "pw", user).Close();
            StringAssert.Contains("display:none", AddRoomButton(site));
        }

        /// <summary>221's 新建会议, which only an administrator sees.</summary>
        static string AddRoomButton(Site site)
        {
            return Regex.Match(Site.Text(site.Get("/ChatNew/RoomList.aspx")), "<input[^>]*id=\"add\"[^>]*>").Value;
        }
    }
}
