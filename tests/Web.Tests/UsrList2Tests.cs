using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>363 usrList2.aspx: users and groups found by name (查找), a user's mobile number (getSpecifyFieldValue) and a group's members' (getUsrPhoneNum).</summary>
    [TestFixture]
    public class UsrList2Tests
    {
        [Test]
        public void TheMobileNumbersOfAUserAndAGroupAreGiven()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string login = "m" + Guid.NewGuid().ToString("N").Substring(0, 8);
            int user = AddRegUserTests.Register(site, login, "", "", "13911112222");
            string page = Site.Text(site.Get("/usrList2.aspx"));
            // A bracket typed in the box is taken as it is: nobody is found, and the page still answers.
            StringAssert.Contains("id=\"Mul_SelSrc\"", Site.Text(site.PostBack("/usrList2.aspx", page, "Button1", "查找", new NameValueCollection { { "Text1", "[" + login } })));
            page = Site.Text(site.PostBack("/usrList2.aspx", page, "Button1", "查找", new NameValueCollection { { "Text1", login } }));
            StringAssert.Contains("<option value=\"用户" + login + "\">用户" + login + "</option>", page);
            StringAssert.Contains("\"value\":\"13911112222\"", site.Ajax("usrList2,Web", "getSpecifyFieldValue", "[\"YDDH\",\"用户" + login + "\"]"));
            string name = "g" + Guid.NewGuid().ToString("N").Substring(0, 8);
            UserGroupReCheck2Tests.Add(site, name, "组" + name, 0);
            int group = Convert.ToInt32(Data.Users(0, name).Rows[0]["UID"]);
            StringAssert.Contains("ok", site.Ajax("UserManager_usrlist6,Web", "AddUser", "[" + group + "," + user + "]"));
            StringAssert.Contains("\"value\":\"13911112222\"", site.Ajax("usrList2,Web", "getUsrPhoneNum", "[\"组" + name + "\"]"));
        }
    }
}
