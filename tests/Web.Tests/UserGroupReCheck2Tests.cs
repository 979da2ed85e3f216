using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 052 UserManager/UserGroup_ReCheck2.aspx: 191's form shown to check (action=0), the group added, under its parent
    /// group when one is given (action=1), or a group's details changed (action=2).
    /// </summary>
    [TestFixture]
    public class UserGroupReCheck2Tests
    {
        const string Page = "/UserManager/UserGroup_ReCheck2.aspx";

        public static string Add(Site site, string name, string cname, int parent)
        {
            return Site.Text(site.Post(Page + "?action=1", new NameValueCollection { { "Text1", name }, { "Text2", cname }, { "Text5", "123" }, { "TEXTAREA1", "说明" }, { "Hidden1", parent.ToString() } }));
        }

        [Test]
        public void AGroupIsCheckedThenAddedUnderItsParent()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "g" + Guid.NewGuid().ToString("N").Substring(0, 8);
            string check = Site.Text(site.Post(Page + "?action=0", new NameValueCollection { { "GroupRegName", name }, { "GroupCName", "上级" }, { "pid", "0" } }));
            StringAssert.Contains("id=\"Text1\" type=\"text\" readonly=\"readonly\" value=\"" + name + "\"", check);
            StringAssert.Contains("action=\"UserGroup_ReCheck2.aspx?action=1\"", check);
            StringAssert.Contains("alert('新增组上级成功!');parent.GetAllTree_UserGTree1();", Add(site, name, "上级", 0));
            int parent = Convert.ToInt32(Data.Users(0, name).Rows[0]["UID"]);
            StringAssert.Contains("alert('新增组下级成功!');parent.FlashHide_UserGTree1(" + parent + ");", Add(site, name + "b", "下级", parent));
            var members = Data.Users(parent, "MemberList");
            Assert.AreEqual(1, members.Rows.Count);
            Assert.AreEqual(name + "b", members.Rows[0]["Name"]);
            Assert.AreEqual(1, Convert.ToInt32(members.Rows[0]["IsMember"]));
        }

        [Test]
        public void AGroupsDetailsAreChanged()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "g" + Guid.NewGuid().ToString("N").Substring(0, 8);
            Add(site, name, "旧名", 0);
            int uid = Convert.ToInt32(Data.Users(0, name).Rows[0]["UID"]);
            string done = Site.Text(site.Post(Page + "?action=2", new NameValueCollection { { "UID", uid.ToString() }, { "GroupRegName", name }, { "GroupCName", "新名" }, { "Tel", "456" }, { "Explanation", "新说明" } }));
            StringAssert.Contains("window.returnValue='" + uid + "';alert('修改组成功!');self.close();", done);
            var row = Data.Users(uid, "").Rows[0];
            Assert.AreEqual("新名", row["CName"]);
            Assert.AreEqual("456", row["Tel"]);
            Assert.AreEqual("新说明", row["Description"]);
        }

        [Test]
        public void ATakenNameAddsNothing()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "g" + Guid.NewGuid().ToString("N").Substring(0, 8);
            Add(site, name, "甲", 0);
            string again = Add(site, name, "乙", 0);
            StringAssert.DoesNotContain("alert(", again);
            StringAssert.Contains("请确认新增组", again);
            Assert.AreEqual("甲", Data.Users(0, name).Rows[0]["CName"]);
        }
    }
}
