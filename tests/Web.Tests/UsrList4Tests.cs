using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 078 UserManager/usrList4.aspx, the users and groups to tick for their mobile numbers (a group's: its members'
    /// telephones, through its member groups), twelve a page, or those whose name holds the key (查找); Ajax
    /// getUsrPhoneNum gives a name's numbers.
    /// </summary>
    [TestFixture]
    public class UsrList4Tests
    {
        const string Page = "/UserManager/usrList4.aspx";

        [Test]
        public void AGroupIsFoundWithItsMembersNumbers()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            UserGroupReCheck2Tests.Add(site, "g" + key, "上组" + key, 0);
            int upper = Convert.ToInt32(Data.Users(0, "g" + key).Rows[0]["UID"]);
            UserGroupReCheck2Tests.Add(site, "g" + key + "b", "下组" + key, upper);
            int lower = Convert.ToInt32(Data.Users(0, "g" + key + "b").Rows[0]["UID"]);
            foreach (var member in new[] { (lower, Data.AddUser("甲" + key, "13911110001")), (upper, Data.AddUser("乙" + key, "13911110002")) })
                StringAssert.Contains("ok", site.Ajax("UserManager_MemberManage2,Web", "AddUser", "[" + member.Item1 + "," + member.Item2 + "]"));
            string page = Site.Text(site.Get(Page));
            string found = Site.Text(site.PostBack(Page, page, "Button1", "查找", new System.Collections.Specialized.NameValueCollection { { "Text1", "上组" + key } }));
            StringAssert.Contains("id=\"Mpckb" + upper + "\"", found);
            StringAssert.Contains("value=\"13911110001,13911110002\"", found);
            StringAssert.DoesNotContain("Mpckb" + lower, found);
            // Its own members only, their telephones (the member group's 123, given by UserGroupReCheck2Tests.Add).
            StringAssert.Contains("\"value\":\"123,13911110002\"", site.Ajax("UserManager_usrList4,Web", "getUsrPhoneNum", "[\"上组" + key + "\"]"));
        }
    }
}
