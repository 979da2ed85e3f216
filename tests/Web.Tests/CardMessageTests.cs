using System;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>153 BankCard/CardMessage.aspx?CID=|Key=, the cards of a folder (not its folders), or those a key finds.</summary>
    [TestFixture]
    public class CardMessageTests
    {
        [Test]
        public void ListsTheCardsOfAFolderAndThoseAKeyFinds()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "卡片类", null).Rows[0]["ID"]);
            string key = "C" + Guid.NewGuid().ToString("N").Substring(0, 6);
            Data.AddFile(folder, "建行卡" + key);
            Data.AddFile(folder, "农行卡");
            Data.AddCategory(folder, "子类", null);
            string list = Site.Text(site.Get("/BankCard/CardMessage.aspx?CID=" + folder));
            StringAssert.Contains("农行卡", list);
            StringAssert.DoesNotContain("子类", list);
            string found = Site.Text(site.Get("/BankCard/CardMessage.aspx?Key=" + HttpUtility.UrlEncode(key)));
            StringAssert.Contains("建行卡" + key, found);
            StringAssert.DoesNotContain("农行卡", found);
        }
    }
}
