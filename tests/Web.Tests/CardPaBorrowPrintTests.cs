using System.Collections.Specialized;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>Property/Card_Pa_Borrow_Print.aspx?type=borrow&amp;Ids=&amp;Borrower=&amp;BorroweDate=&amp;CID=, the slip 310's 打印借阅单 opens.</summary>
    [TestFixture]
    public class CardPaBorrowPrintTests
    {
        [Test]
        public void PrintsTheCopiesConfirmed()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = CardPaPutTests.FileWithCopies(site, 2);
            string path = "/Property/Card_Pa_Borrow.aspx?CID=" + file + "&BorrowID=1";
            string page = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "butSubmit", "确定", new NameValueCollection { { "Input_BorrowId", "1-2" }, { "Borrower", "张三" } }));
            page = Site.Text(site.PostBack(path, page, "__EVENTTARGET", "LinkButton1", new NameValueCollection { { "Borrower", "张三" }, { "CheckBoxList1$0", "1" }, { "CheckBoxList1$1", "2" } }));
            string slip = Regex.Match(page, "window.open\\(\"(Card_Pa_Borrow_Print\\.aspx\\?type=borrow[^\"]+)\"").Groups[1].Value;
            StringAssert.Contains("&CID=" + file, slip);
            page = Site.Text(site.Get("/Property/" + slip));
            StringAssert.Contains("<span id=\"Subject\">档案</span>", page);
            StringAssert.Contains("<span id=\"Ids\">1,2</span>", page);
            StringAssert.Contains("<span id=\"Borrower\">张三</span>", page);
        }
    }
}
