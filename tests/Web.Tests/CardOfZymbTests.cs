using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>234 Property/card_of_zymb.aspx?CID=, the dialog that edits a category's list of extra fields (opened by 287's modcardmu.aspx).</summary>
    [TestFixture]
    public class CardOfZymbTests
    {
        [Test]
        public void FieldsAddedThenRenamedAndDropped()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "合同", null).Rows[0]["ID"]);
            string path = "/Property/card_of_zymb.aspx?CID=" + folder;
            StringAssert.Contains("window.returnValue=" + folder + ";", Save(site, path, "0", "金额|$,0|$,|$,100|$,*$|,付款方式|$,6|$,现金,转账|$,现金|$,*"));
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("value=\"100\" label=\"0\" title=\"\" oldseq=\"0\">金额</option>", page);
            StringAssert.Contains("label=\"6\" title=\"现金,转账\" oldseq=\"1\">付款方式</option>", page);
            // The second kept under a new name, first; the first dropped.
            Save(site, path, "2", "支付方式|$,6|$,现金,转账|$,转账|$,1");
            page = Site.Text(site.Get(path));
            StringAssert.Contains("value=\"转账\" label=\"6\" title=\"现金,转账\" oldseq=\"0\">支付方式</option>", page);
            StringAssert.DoesNotContain("oldseq=\"1\"", page);
        }

        static string Save(Site site, string path, string oldSeqs, string items)
        {
            string page = Site.Text(site.Get(path));
            return Site.Text(site.PostBack(path, page, "sItem", items, new NameValueCollection { { "OldSeqs", oldSeqs } }));
        }
    }
}
