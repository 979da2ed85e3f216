using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>276 UserManager/usrlist6.aspx?type=: the user tree (142) to pick from; a user picked joins the group (Ajax AddUser).</summary>
    [TestFixture]
    public class UsrList6Tests
    {
        [Test]
        public void AUserPickedJoinsTheGroup()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("fAdd(window.dialogArguments,this.Uid,this.CName);", Site.Text(site.Get("/UserManager/usrlist6.aspx?type=author")));
            string name = "g" + Guid.NewGuid().ToString("N").Substring(0, 8);
            UserGroupReCheck2Tests.Add(site, name, "组" + name, 0);
            int group = Convert.ToInt32(Data.Users(0, name).Rows[0]["UID"]);
            int user = Data.Register("pw", out _);
            StringAssert.Contains("\"value\":\"ok\"", site.Ajax("UserManager_usrlist6,Web", "AddUser", "[" + group + "," + user + "]"));
            Assert.AreEqual(user, Convert.ToInt32(Data.Users(group, "MemberList").Rows[0]["UID"]));
        }
    }
}
