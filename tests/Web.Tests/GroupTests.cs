using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 357 UserManager/group.aspx: members put into a group at its end or after a member (Ajax AddMembers), in that order in
    /// 248's tree (GetGroup), and taken out (DelMembers); the groups' tree has the context menu.
    /// </summary>
    [TestFixture]
    public class GroupTests
    {
        static string Members(Site site, int group) => Regex.Unescape(site.Ajax("Control_UserTree_UserGTree,Web", "GetGroup", "[" + group + ",\"\"]"));

        [Test]
        public void MembersKeepTheirPlaceAndAreTakenOut()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("UserGTree1.Menu(this)", Site.Text(site.Get("/UserManager/group.aspx")));
            string name = "g" + Guid.NewGuid().ToString("N").Substring(0, 8);
            UserGroupReCheck2Tests.Add(site, name, "组" + name, 0);
            int group = Convert.ToInt32(Data.Users(0, name).Rows[0]["UID"]);
            int a = Data.AddUser("序甲" + group, ""), b = Data.AddUser("序乙" + group, ""), c = Data.AddUser("序丙" + group, "");
            site.Ajax("UserManager_Group,Web", "AddMembers", "[" + group + "," + group + "," + b + ",\"\"]");
            site.Ajax("UserManager_Group,Web", "AddMembers", "[" + group + "," + group + "," + a + ",\"\"]");
            site.Ajax("UserManager_Group,Web", "AddMembers", "[" + group + "," + b + "," + c + ",\"\"]");
            StringAssert.IsMatch("序乙" + group + ".*序丙" + group + ".*序甲" + group, Members(site, group));
            site.Ajax("UserManager_Group,Web", "DelMembers", "[" + group + "," + c + "]");
            StringAssert.DoesNotContain("序丙", Members(site, group));
            // The right tree's 未加入组的用户 (-1) is no user: not taken as a member.
            site.Ajax("UserManager_Group,Web", "AddMembers", "[" + group + "," + group + ",-1,\"\"]");
            Assert.AreEqual(0, Convert.ToInt64(ProImageTests.Sql("select count(*) from GroupMembers where GroupUID = " + group + " and MemberUID = -1")));
        }
    }
}
