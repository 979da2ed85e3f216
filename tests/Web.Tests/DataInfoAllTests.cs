using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>017 QKSystem/DataInfoAll.aspx (251's 考勤查询): the groups and users the viewer's attendance level (CkAdmin) lets him look at.</summary>
    [TestFixture]
    public class DataInfoAllTests
    {
        [Test]
        public void AnAdministratorOfAllGroupsPicksAnyGroupOrMember()
        {
            int a = Data.Register("pw", out string nameA);
            int group = Data.AddGroup("组" + nameA, a);
            var site = new Site();
            site.LoginAsAdmin();
            SetLevel(site, 10001, "1", "");
            string page = Site.Text(site.Get("/QKSystem/DataInfoAll.aspx"));
            StringAssert.Contains("<option value=\"" + group + "\" style=\"color:Red;\">组" + nameA + "</option>", page);
            StringAssert.Contains("<option value=\"" + a + "\">└用户" + nameA + "</option>", page);
            StringAssert.Contains("<option selected=\"selected\" value=\"0\">全部用户</option>", page);
        }

        [Test]
        public void AGroupsAdministratorPicksOnlyHisGroup()
        {
            int a = Data.Register("pw", out string nameA);
            string groupName = "组" + nameA;
            int group = Data.AddGroup(groupName, a);
            var admin = new Site();
            admin.LoginAsAdmin();
            SetLevel(admin, a, "2", groupName);
            var site = new Site();
            site.Login(nameA, "pw");
            string page = Site.Text(site.Get("/QKSystem/DataInfoAll.aspx"));
            StringAssert.IsMatch("<select name=\"Select1\" id=\"Select1\" size=\"15\">\\s*<option value=\"" + group + "\">" + groupName + "</option>\\s*</select>", page);
        }

        [Test]
        public void AUserWithoutAttendanceRightsIsToldSo()
        {
            Data.Register("pw", out string name);
            var site = new Site();
            site.Login(name, "pw");
            StringAssert.Contains("<option value=\"-1\">没有权限</option>", Site.Text(site.Get("/QKSystem/DataInfoAll.aspx")));
        }

        /// <summary>Sets user uid's attendance level through 097's dialog (UserType 1 all groups, 2 the group named).</summary>
        internal static void SetLevel(Site site, int uid, string level, string group)
        {
            string user = "/QKSystem/UserInfo.aspx?XUID=" + uid;
            site.PostBack(user, Site.Text(site.Get(user)), "Button1", "保存", new NameValueCollection
                { { "WorkId", "W" + uid }, { "workType", "0" }, { "TextBox1", "2020-03-01" }, { "TextBox2", "5" }, { "UserType", level }, { "GName", group } }).Close();
        }
    }
}
