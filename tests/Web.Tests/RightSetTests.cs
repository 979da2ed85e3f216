using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 283 UserManger/RightSet.aspx?cid=: users picked given the rights ticked and a security level (授权, Button1), a user's
    /// rights shown (Ajax getRight) and taken away (取消授权, Button2).
    /// </summary>
    [TestFixture]
    public class RightSetTests
    {
        [Test]
        public void RightsAreGrantedShownAndRevoked()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Convert.ToInt64(Data.AddCategory(0, "授权目录", "").Rows[0]["ID"]);
            int a = Data.AddUser("授甲" + cid, ""), b = Data.AddUser("授乙" + cid, "");
            string path = "/UserManger/RightSet.aspx?cid=" + cid;
            string page = Site.Text(site.Get(path));
            site.PostBack(path, page, "__EVENTTARGET", "Button1", new NameValueCollection { { "ckb", a + "," + b }, { "RightCode", "12" }, { "SecC_Selb", "2" } }).Close();
            page = Site.Text(site.Get(path));
            StringAssert.Contains("Uid='" + a + "'", page);
            StringAssert.Contains("Uid='" + b + "'", page);
            StringAssert.Contains("\"value\":\"12#2\"", site.Ajax("UserManger_RightSet,Web", "getRight", "[" + b + "]"));
            site.PostBack(path, page, "__EVENTTARGET", "Button2", new NameValueCollection { { "UsrId", a.ToString() } }).Close();
            page = Site.Text(site.Get(path));
            StringAssert.DoesNotContain("Uid='" + a + "'", page);
            StringAssert.Contains("Uid='" + b + "'", page);
            StringAssert.Contains("\"value\":\"\"", site.Ajax("UserManger_RightSet,Web", "getRight", "[" + a + "]"));
        }
    }
}
