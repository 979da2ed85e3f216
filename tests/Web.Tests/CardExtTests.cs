using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 314 BankCard/CardExt.aspx?CID=, an entry's card read-only (the page 139's card search frames and 341's
    /// cardedit.aspx goes back to), its edit link offered when the user may write it.
    /// </summary>
    [TestFixture]
    public class CardExtTests
    {
        [Test]
        public void ShowsTheEntryReadOnlyAndOffersItsEditPage()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "卡片类", null).Rows[0]["ID"]);
            long entry = Data.AddFile(folder, "客户甲", author: "王五");
            string page = Site.Text(site.Get("/BankCard/CardExt.aspx?CID=" + entry));
            StringAssert.Contains("value=\"客户甲\"", page);
            StringAssert.Contains("<script>openEdit();</script>", page);
        }

        [Test]
        public void AnEntryThatIsNotThereShowsNothing()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/BankCard/CardExt.aspx?CID=x1"));
            StringAssert.Contains("无法获取该条目的详细信息", page);
        }
    }
}
