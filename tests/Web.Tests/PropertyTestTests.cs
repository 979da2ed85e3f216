using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 217 Property/PropertyTest.ascx, the entry's property tabs, on 086's card page Property/mireMexCards.aspx
    /// (linked as ../PropertyTest/mireMexCards.aspx by 208's new-folder dialog).
    /// </summary>
    [TestFixture]
    public class PropertyTestTests
    {
        [Test]
        public void TheCardOfANewGoodsEntryShowsItsTabsAndGoesOnToTheNext()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = GoodsFolder();
            long first = NewEntry(site, folder, out string page);
            StringAssert.Contains("src=\"Card_TMB.aspx?ItemID=" + first + "\"", page);
            StringAssert.Contains("lang=\"Card_OW.aspx?CID=" + first + "&amp;Card=4&amp;RIG=True\"", page);
            StringAssert.IsMatch("title=\"已经是第一条\"", page);
            long second = NewEntry(site, folder, out page);
            // The first one's 下一条 goes on to the second.
            string card = "/Property/mireMexCards.aspx?ItemID=" + first;
            var next = site.PostBack(card, Site.Text(site.Get(card)), "MyProCard$Button2", "下一条");
            Assert.AreEqual("/Property/mireMexCards.aspx?ItemID=" + second, Site.Follow(card, next));
        }

        /// <summary>A goods folder (Kind 4), made as the program's classes make one.</summary>
        public static long GoodsFolder()
        {
            return Convert.ToInt64(Data.AddCategory(0, "物品" + Guid.NewGuid().ToString("N").Substring(0, 6), null, kind: 4).Rows[0]["ID"]);
        }

        /// <summary>Opens the card page under the folder, as its link does (PropertyTest/, sent on to Property/): it makes a new entry there and shows its card.</summary>
        public static long NewEntry(Site site, long folder, out string page)
        {
            string path = Site.Follow("/PropertyTest/mireMexCards.aspx?PID=" + folder, site.Get("/PropertyTest/mireMexCards.aspx?PID=" + folder));
            StringAssert.StartsWith("/Property/mireMexCards.aspx?", path);
            page = Site.Text(site.Get(path));
            var m = Regex.Match(page, "name=\"PutCID\"[^>]*value=\"(\\d+)\"");
            Assert.IsTrue(m.Success, page);
            return long.Parse(m.Groups[1].Value);
        }
    }
}
