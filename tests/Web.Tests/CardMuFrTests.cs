using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 326 Property/Card_MuFr.aspx?CID=&amp;Kind=&amp;tType=, 358's frame: the fields a card of the entry shows
    /// (PropDispInfo Add, Update, Delete), which the card page then follows.
    /// </summary>
    [TestFixture]
    public class CardMuFrTests
    {
        [Test]
        public void ANewDisplaySetIsKeptAndTheCardShowsIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long entry = PropertyTestTests.NewEntry(site, PropertyTestTests.GoodsFolder(), out _);
            string path = "/Property/Card_MuFr.aspx?CID=" + entry + "&Kind=4&tType=Rb_file";
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("<input id=\"RbSv3\" type=\"radio\" name=\"RbS\" value=\"RbSv3\" checked=\"checked\"", page);
            page = Save(site, path, page, "RbSv3", "Subject,Author$名称,作者");
            StringAssert.Contains("<option value=\"Author\" class=\"sfblue\">作者</option>", page);
            string card = Site.Text(site.Get("/Property/mireMexCards.aspx?ItemID=" + entry));
            StringAssert.Contains("Card_TZH.aspx?ItemID=" + entry, card);
            // A second new set of the same kind is refused.
            StringAssert.Contains("alert('新建失败，已存在该自定义属性方式", Save(site, path, page, "RbSv3", "Subject$名称"));
        }

        static string Save(Site site, string path, string page, string how, string item)
        {
            var fields = new NameValueCollection { { "dDownL", "20" }, { "RbS", how } };
            return Site.Text(site.PostBack(path, page, "sItem", item, fields));
        }
    }
}
