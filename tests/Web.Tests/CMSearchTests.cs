using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>014 Client_Management/CMSearch.aspx, the client module's frame: the top bar's 客户资料, a search, its own login by the CardLogin cookie.</summary>
    [TestFixture]
    public class CMSearchTests
    {
        [Test]
        public void TheTopBarLinksItWhenTheModuleIsOn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("MisClientManage", "True"))
                StringAssert.Contains("客户资料", Site.Text(site.Get("/MisFrame/Top.aspx")));
            StringAssert.Contains("src=\"CMMessage.aspx?Key=甲\"", Site.Text(site.Get("/Client_Management/CMSearch.aspx?Key=甲")));
        }

        [Test]
        public void AKeyWithAnAmpersandIsSearchedWhole()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("src=\"CMMessage.aspx?Key=甲%26乙\"", Site.Text(site.Get("/Client_Management/CMSearch.aspx?Key=甲%26乙")));
        }

        [Test]
        public void WithoutASessionOrCookieItSendsToItsLogin()
        {
            Assert.AreEqual("/Client_Management/Login.aspx", Site.Follow("/Client_Management/CMSearch.aspx", new Site().Get("/Client_Management/CMSearch.aspx")));
        }

        [Test]
        public void TheCookieLogsInANewSession()
        {
            var first = new Site();
            string page = Site.Text(first.Get("/Client_Management/Login.aspx"));
            first.PostBack("/Client_Management/Login.aspx", page, "__EVENTTARGET", "Button1", new NameValueCollection { { "Text1", "admin" }, { "Text2", "admin" } }).Close();
            long folder = Convert.ToInt64(Data.AddCategory(0, "客户类", null).Rows[0]["ID"]);
            Data.AddCategory(folder, "丙公司", "mireMexCM");
            var later = new Site();
            later.SetCookie("CardLogin", first.Cookie("CardLogin"));
            Site.Text(later.Get("/Client_Management/CMSearch.aspx"));
            StringAssert.Contains("丙公司", Site.Text(later.Get("/Client_Management/CMMessage.aspx?CID=" + folder)));
        }

        [Test]
        public void AnotherDatabaseInItsAddressIsNotTaken()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "客户类", null).Rows[0]["ID"]);
            Data.AddCategory(folder, "丁公司", "mireMexCM");
            Site.Text(site.Get("/Client_Management/CMSearch.aspx?SV=127.0.0.1,1433&Db=mingcheng"));
            StringAssert.Contains("丁公司", Site.Text(site.Get("/Client_Management/CMMessage.aspx?CID=" + folder)));
        }
    }
}
