using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 042 UserManager/membermanage2.aspx: a group picked from its list, its members and the others found by a key
    /// (Ajax GetUser), a user or group added to it (AddUser) or taken out (DelUser).
    /// </summary>
    [TestFixture]
    public class MemberManage2Tests
    {
        static string Ajax(Site site, string method, string args) => Regex.Unescape(site.Ajax("UserManager_MemberManage2,Web", method, args));

        [Test]
        public void AUserIsAddedToAGroupAndTakenOut()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "g" + Guid.NewGuid().ToString("N").Substring(0, 8);
            UserGroupReCheck2Tests.Add(site, name, "组" + name, 0);
            int group = Convert.ToInt32(Data.Users(0, name).Rows[0]["UID"]);
            int user = Data.Register("pw", out string login);
            StringAssert.Contains("<option value=\"" + group + "\">组" + name + "  (" + name + ")  [说明]</option>", Site.Text(site.Get("/UserManager/membermanage2.aspx")));
            StringAssert.Contains("Uid='" + user + "' CName='用户" + login + "'", Ajax(site, "GetUser", "[\"" + login + "\"," + group + ",\"AllUsrDIV\"]"));
            StringAssert.Contains("\"value\":\"ok\"", Ajax(site, "AddUser", "[" + group + "," + user + "]"));
            StringAssert.Contains("ondblclick=fDel() onclick='HLItem(this);'IsMember='0' Uid='" + user + "'", Ajax(site, "GetUser", "[\"\"," + group + ",\"MemberDIV\"]"));
            StringAssert.DoesNotContain("Uid='" + user + "'", Ajax(site, "GetUser", "[\"" + login + "\"," + group + ",\"AllUsrDIV\"]"));
            StringAssert.Contains("\"value\":\"ok\"", Ajax(site, "DelUser", "[" + group + "," + user + "]"));
            StringAssert.DoesNotContain("Uid='" + user + "'", Ajax(site, "GetUser", "[\"\"," + group + ",\"MemberDIV\"]"));
        }

        [Test]
        public void AGroupCannotHoldItselfNorAGroupItIsIn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "g" + Guid.NewGuid().ToString("N").Substring(0, 8);
            UserGroupReCheck2Tests.Add(site, name, "上", 0);
            int upper = Convert.ToInt32(Data.Users(0, name).Rows[0]["UID"]);
            UserGroupReCheck2Tests.Add(site, name + "b", "下", upper);
            int lower = Convert.ToInt32(Data.Users(0, name + "b").Rows[0]["UID"]);
            const string refused = "对象不能添加,可能没有权限或不允许循环包含!";
            StringAssert.Contains(refused, Ajax(site, "AddUser", "[" + upper + "," + upper + "]"));
            StringAssert.Contains(refused, Ajax(site, "AddUser", "[" + lower + "," + upper + "]"));
        }
    }
}
