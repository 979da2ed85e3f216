using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>Property/Card_jyqd_print.aspx?CID=&amp;Type=JY|FF, 172's [打印借阅清单] and [打印发放清单]: the entry's lendings, or its hand-outs.</summary>
    [TestFixture]
    public class CardJyqdPrintTests
    {
        [Test]
        public void PrintsTheLentAndTheHandedOutApart()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = CardPaPutTests.FileWithCopies(site, 3);
            string borrow = "/Property/Card_Pa_Borrow.aspx?CID=" + file + "&BorrowID=1";
            string page = Site.Text(site.PostBack(borrow, Site.Text(site.Get(borrow)), "butSubmit", "确定", new NameValueCollection { { "Input_BorrowId", "1-2" }, { "Borrower", "张三" } }));
            site.PostBack(borrow, page, "butSubmit", "确定", new NameValueCollection { { "Borrower", "张三" }, { "CheckBoxList1$0", "1" }, { "CheckBoxList1$1", "2" } }).Close();
            CardPaPutTests.Put(site, file, 3, "李四");
            string list = Site.Text(site.Get("/Property/Card_OT.aspx?CID=" + file + "&Card=jyqd&RIG=True"));
            StringAssert.Contains("window.open(&#39;Card_jyqd_print.aspx?CID=" + file + "&amp;Type=FF&#39;)", list);
            string lent = Site.Text(site.Get("/Property/Card_jyqd_print.aspx?CID=" + file + "&Type=JY"));
            StringAssert.Contains("借阅清单", lent);
            Assert.AreEqual(2, System.Text.RegularExpressions.Regex.Matches(lent, "<td>张三</td>").Count);
            StringAssert.DoesNotContain("李四", lent);
            string put = Site.Text(site.Get("/Property/Card_jyqd_print.aspx?CID=" + file + "&Type=FF"));
            StringAssert.Contains("<td>3</td><td>发放</td><td>李四</td>", put);
            StringAssert.DoesNotContain("张三", put);
        }
    }
}
