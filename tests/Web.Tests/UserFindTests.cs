using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>203 UserManager/UserFind.aspx: the departments and titles to pick, the users found by key, department and title (Ajax GetUser).</summary>
    [TestFixture]
    public class UserFindTests
    {
        [Test]
        public void UsersAreFoundByDepartment()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string dept = "部" + Guid.NewGuid().ToString("N").Substring(0, 6), a = "f" + Guid.NewGuid().ToString("N").Substring(0, 8), b = "f" + Guid.NewGuid().ToString("N").Substring(0, 8);
            int ua = AddRegUserTests.Register(site, a, dept, "科长", "");
            int ub = AddRegUserTests.Register(site, b, dept + "乙", "科长", "");
            StringAssert.Contains(">" + dept + "</option>", Site.Text(site.Get("/UserManager/UserFind.aspx")));
            string found = Regex.Unescape(site.Ajax("UserManager_UserFind2,Web", "GetUser", "[\"\",\"" + dept + "\",\"科长\"]"));
            StringAssert.Contains("Uid='" + ua + "'", found);
            StringAssert.DoesNotContain("Uid='" + ub + "'", found);
        }
    }
}
