using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>097 QKSystem/UserInfo.aspx?XUID=, a user's attendance settings (154's link 设置), and 085's panel showing them.</summary>
    [TestFixture]
    public class UserInfoTests
    {
        internal static string Save(Site site, int uid, string date, string userType, string group)
        {
            string path = "/QKSystem/UserInfo.aspx?XUID=" + uid;
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button1", "保存", new NameValueCollection {
                { "Mac", "AA-BB" }, { "WorkId", "W007" }, { "workType", "1" }, { "TextBox1", date }, { "TextBox2", "5" }, { "UserType", userType }, { "GName", group } }));
        }

        [Test]
        public void TheSettingsAreKeptAndShownAgain()
        {
            int uid = Data.Register("pw", out string name);
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("window.close();", Save(site, uid, "2020-03-01", "1", ""));
            string page = Site.Text(site.Get("/QKSystem/UserInfo.aspx?XUID=" + uid));
            StringAssert.Contains("value=\"AA-BB\"", page);
            StringAssert.Contains("value=\"W007\"", page);
            StringAssert.Contains("value=\"" + new DateTime(2020, 3, 1).ToShortDateString() + "\"", page);
            StringAssert.Contains("value=\"[对所有组有全权限]\"", page);
        }

        [Test]
        public void AWrongDateOrGroupLeavesThemAsTheyWere()
        {
            int uid = Data.Register("pw", out string name);
            var site = new Site();
            site.LoginAsAdmin();
            Save(site, uid, "2020-03-01", "1", "");
            Save(site, uid, "not a date", "2", "nosuchgroup");
            string page = Site.Text(site.Get("/QKSystem/UserInfo.aspx?XUID=" + uid));
            StringAssert.Contains("value=\"" + new DateTime(2020, 3, 1).ToShortDateString() + "\"", page);
            StringAssert.Contains("value=\"[对所有组有全权限]\"", page);
        }

        [Test]
        public void TheLeaveDaysAreKeptWithoutAHireDate()
        {
            int uid = Data.Register("pw", out _);
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("window.close();", Save(site, uid, "", "0", ""));
            StringAssert.Contains("value=\"5\" name=\"TextBox2\"", Site.Text(site.Get("/QKSystem/UserInfo.aspx?XUID=" + uid)));
        }

        [Test]
        public void AnAdministratorOfAllGroupsSetsAnotherUsersSettings()
        {
            int a = Data.Register("pw", out string nameA);
            int b = Data.Register("pw", out _);
            var admin = new Site();
            admin.LoginAsAdmin();
            DataInfoAllTests.SetLevel(admin, a, "1", "");
            var site = new Site();
            site.Login(nameA, "pw");
            StringAssert.Contains("window.close();", Save(site, b, "2021-04-05", "0", ""));
            StringAssert.Contains("value=\"W007\"", Site.Text(admin.Get("/QKSystem/UserInfo.aspx?XUID=" + b)));
            StringAssert.Contains("value=\"W" + a + "\"", Site.Text(admin.Get("/QKSystem/UserInfo.aspx?XUID=" + a)));
        }
    }
}
