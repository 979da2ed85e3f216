using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>339 UserManager/sysmanager2.aspx: a user made a system administrator (AddUser to 4096) and no longer one (DelUser).</summary>
    [TestFixture]
    public class SysManager2Tests
    {
        static string Ajax(Site site, string method, string args) => Regex.Unescape(site.Ajax("UserManager_SysManager2,Web", method, args));

        [Test]
        public void AUserBecomesAnAdministratorAndStopsBeingOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("UserManager_SysManager2", Site.Text(site.Get("/UserManager/sysmanager2.aspx")));
            int user = Data.Register("pw", out string login);
            StringAssert.Contains("Uid='" + user + "'", Ajax(site, "GetUser", "[\"" + login + "\",4096,\"AllUsrDIV\"]"));
            StringAssert.Contains("\"value\":\"ok\"", Ajax(site, "AddUser", "[4096," + user + "]"));
            StringAssert.Contains("Uid='" + user + "'", Ajax(site, "GetUser", "[\"\",4096,\"MemberDIV\"]"));
            StringAssert.Contains("\"value\":\"ok\"", Ajax(site, "DelUser", "[4096," + user + "]"));
            StringAssert.DoesNotContain("Uid='" + user + "'", Ajax(site, "GetUser", "[\"\",4096,\"MemberDIV\"]"));
        }

        [Test]
        public void TheUserLoggedInCannotRemoveHimself()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("你不能删除当前使用中的用户的管理员权限!", Ajax(site, "DelUser", "[4096," + Data.Admin + "]"));
            StringAssert.Contains("Uid='" + Data.Admin + "'", Ajax(site, "GetUser", "[\"\",4096,\"MemberDIV\"]"));
        }
    }
}
