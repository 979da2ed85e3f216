using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 142 Control/UserTree/UserTree.ascx, the user tree the pickers declare (083): the users and groups whose name,
    /// address, department or title hold the key (Ajax GetUser, one to click; GetUserSelect, several to tick), the
    /// page's row filter applied.
    /// </summary>
    [TestFixture]
    public class ControlUserTreeTests
    {
        static string Ajax(Site site, string method, string args) => Regex.Unescape(site.Ajax("Control_UserTree_UserTree,Web", method, args));

        [Test]
        public void TheUsersFoundAreListedAndTheFilterKeepsGroupsOut()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int user = Data.Register("pw", out string login);
            string key = login.Substring(1);
            UserGroupReCheck2Tests.Add(site, "g" + key, "组" + key, 0);
            site.Get("/UserManager/usrList1.aspx").Close(); // the pickers' trees: DRZW with IsMember=0, and with no filter
            site.Get("/UserManager/usrlist6.aspx").Close();
            string one = Ajax(site, "GetUser", "[\"" + key + "\",\"a(this.CName,this.Phone);\",\"DRZW\",\"IsMember=0\"]");
            StringAssert.Contains("<tr onclick='a(this.CName,this.Phone);' IsMember='0' Uid='" + user + "' CName='用户" + login + "'", one);
            StringAssert.DoesNotContain("组" + key, one);
            string many = Ajax(site, "GetUserSelect", "[\"" + key + "\",\"\",\"DRZW\",\"\"]");
            StringAssert.Contains("<input value='" + user + "' type='checkbox' name='ckb'", many);
            StringAssert.Contains("IsMember='1'", many);
            Assert.AreEqual("", Ajax(site, "GetUser", "[\"" + key + "x\",\"\",\"DRZW\",\"\"]").Replace("{\"value\":\"\",\"error\":null}", ""));
        }

        [Test]
        public void AColumnOrFilterNoTreeShowedIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            site.Get("/UserManager/usrList1.aspx").Close();
            string name = "电话" + Guid.NewGuid().ToString("N").Substring(0, 6);
            Data.AddUser(name, "010-7654321");
            StringAssert.DoesNotContain("010-7654321", Ajax(site, "GetUser", "[\"" + name + "\",\"\",\"Tel\",\"IsMember=0\"]"));
            StringAssert.DoesNotContain("Uid='" + Data.Admin + "'", Ajax(site, "GetUser", "[\"admin\",\"\",\"DRZW\",\"\"]"));
        }
    }
}
