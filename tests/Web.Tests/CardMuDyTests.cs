using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 358 Property/card_mudy.aspx?CID=, the choice of an entry's custom display kind, opened by 显示方式 on the
    /// card page (086 Property/mireMexCards.aspx): its kind checked and 326's Card_MuFr.aspx framed for it.
    /// </summary>
    [TestFixture]
    public class CardMuDyTests
    {
        [Test]
        public void TheCardsLinkShowsTheKindOfTheEntryAndFramesItsDisplaySet()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = PropertyTestTests.GoodsFolder();
            long entry = PropertyTestTests.NewEntry(site, folder, out string card);
            StringAssert.Contains("<a href=\"card_mudy.aspx?CID=" + entry + "\"", card);
            string page = Site.Text(site.Get("/Property/card_mudy.aspx?CID=" + entry));
            StringAssert.Contains("<input id=\"Rb_file\" type=\"radio\" name=\"RbDy\" value=\"Rb_file\" checked=\"checked\"", page);
            StringAssert.Contains("Src=\"Card_MuFr.aspx?CID=" + entry + "&amp;Kind=4&amp;tType=Rb_file\"", page);
            page = Site.Text(site.Get("/Property/card_mudy.aspx?CID=" + folder));
            StringAssert.Contains("value=\"Rb_catelog\" checked=\"checked\"", page);
        }
    }
}
