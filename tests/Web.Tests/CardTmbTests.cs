using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>200 Property/Card_TMB.aspx, the card of a goods entry (the 物品 frame of its card page), with its stock limits.</summary>
    [TestFixture]
    public class CardTmbTests
    {
        [Test]
        public void ChangesSavedAreReadBack()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = PropertyTestTests.NewEntry(site, PropertyTestTests.GoodsFolder(), out _);
            string card = "/Property/Card_TMB.aspx?ItemID=" + cid;
            string page = Site.Text(site.Get(card));
            StringAssert.Contains("value=\"新建物品\"", page);
            string saved = Site.Text(site.PostBack(card, page, "tType", "Save", new NameValueCollection { { "txtSubject", "打印纸" }, { "txtQMax", "50" }, { "txtQMin", "5" } }));
            StringAssert.Contains("<Script>window.parent.isClose++</Script>", saved);
            page = Site.Text(site.Get(card));
            StringAssert.Contains("value=\"打印纸\"", page);
            StringAssert.IsMatch("name=\"txtQMax\" type=\"text\" value=\"50\"|value=\"50\"[^>]*name=\"txtQMax\"", page);
            StringAssert.IsMatch("name=\"txtQMin\" type=\"text\" value=\"5\"|value=\"5\"[^>]*name=\"txtQMin\"", page);
        }

        [Test]
        public void AnEmptySubjectIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = PropertyTestTests.NewEntry(site, PropertyTestTests.GoodsFolder(), out _);
            string card = "/Property/Card_TMB.aspx?ItemID=" + cid;
            string saved = Site.Text(site.PostBack(card, Site.Text(site.Get(card)), "tType", "Save", new NameValueCollection { { "txtSubject", "" }, { "txtQMax", "9" } }));
            StringAssert.StartsWith("<Script>alert('主题不能为空')</Script>", saved);
            StringAssert.Contains("value=\"新建物品\"", Site.Text(site.Get(card)));
        }
    }
}
