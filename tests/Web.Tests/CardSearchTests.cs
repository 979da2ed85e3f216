using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>139 BankCard/CardSearch.aspx, the card search frame: the top bar's 银行卡, its login by the CardLogin cookie, a card deleted (Ajax DelFile).</summary>
    [TestFixture]
    public class CardSearchTests
    {
        [Test]
        public void TheTopBarOpensTheModuleWhenItIsOn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("MisBankCard", "true"))
                StringAssert.Contains("href=\"../bankCard/CardManagement.aspx\"", Site.Text(site.Get("/MisFrame/Top.aspx")));
            StringAssert.Contains("src=\"CardSearch.aspx\"", Site.Text(site.Get("/bankCard/CardManagement.aspx")));
            StringAssert.Contains("src=\"cardmessage.aspx?key=%e5%8d%a1\"", Site.Text(site.Get("/BankCard/CardSearch.aspx?Key=卡")).ToLower());
        }

        [Test]
        public void WithoutASessionTheCookieLogsIn()
        {
            Assert.AreEqual("/BankCard/CardLogin.aspx", Site.Follow("/BankCard/CardSearch.aspx", new Site().Get("/BankCard/CardSearch.aspx")));
            var first = new Site();
            string page = Site.Text(first.Get("/BankCard/CardLogin.aspx"));
            first.PostBack("/BankCard/CardLogin.aspx", page, "__EVENTTARGET", "Button1", new NameValueCollection { { "Text1", "admin" }, { "Text2", "admin" } }).Close();
            var later = new Site();
            later.SetCookie("CardLogin", first.Cookie("CardLogin"));
            StringAssert.Contains("id=\"SeachData\"", Site.Text(later.Get("/BankCard/CardSearch.aspx")));
        }

        [Test]
        public void DeletesACard()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "卡片类", null).Rows[0]["ID"]);
            long card = Data.AddFile(folder, "工行卡");
            Site.Text(site.Get("/BankCard/CardSearch.aspx"));
            site.Ajax("BankCard_CardSearch,Web", "DelFile", "[" + card + "]");
            StringAssert.DoesNotContain("工行卡", Site.Text(site.Get("/BankCard/CardMessage.aspx?CID=" + folder)));
        }
    }
}
