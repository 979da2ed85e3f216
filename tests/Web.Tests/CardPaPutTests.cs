using System.Collections.Specialized;
using System.Data.SqlClient;
using NUnit.Framework;
using static ZaltaTro.ClTo_G;

namespace Web.Tests
{
    /// <summary>Property/Card_Pa_Put.aspx?CID=&amp;BorrowID=, the paper copies list's 发放 (172 Card_OT): a copy handed out for good.</summary>
    [TestFixture]
    public class CardPaPutTests
    {
        [Test]
        public void HandsOutTwoCopiesAndRefusesOneGone()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = FileWithCopies(site, 2);
            string list = "/Property/Card_OT.aspx?CID=" + file + "&Card=fsqd&RIG=True";
            StringAssert.Contains("Card_Pa_put.aspx?CID=" + file + "&amp;BorrowID=2", Site.Text(site.Get(list)));
            StringAssert.Contains("window.returnValue=" + file, Put(site, file, 1, "李四"));
            Put(site, file, 2, "王五");
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            var papers = new Cls_GetPapers { OperationUid = Data.Admin, Password = Data.Hash("admin"), CID = file }.GetPapers(ref cn);
            cn.Dispose();
            Assert.AreEqual("李四", papers.Rows[0]["Borrower"]);
            Assert.AreEqual("已发放", papers.Rows[1]["State"]);
            StringAssert.DoesNotContain("Card_Pa_put.aspx", Site.Text(site.Get(list)));
            StringAssert.Contains("alert('第1份不存在或已经借出')", Put(site, file, 1, "赵六"));
        }

        [Test]
        public void AHandOutDateIsKeptAsADateAndANonDateIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = FileWithCopies(site, 3);
            Put(site, file, 1, "李四", "2026-12-15");
            Put(site, file, 2, "王五", "12/16/2026");
            // not a date: refused, as 310's 借阅 refuses one, and copy 3 stays in the list to hand out
            StringAssert.Contains("alert('日期格式不对!')", Put(site, file, 3, "赵六", "明天"));
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            var lendings = new Cls_GetBorrow { OperationUid = Data.Admin, Password = Data.Hash("admin"), CID = file }.GetBorrow(ref cn);
            cn.Dispose();
            Assert.AreEqual(2, lendings.Rows.Count);
            Assert.AreEqual(new System.DateTime(2026, 12, 15), lendings.Rows[0]["Bo_Time"]);
            Assert.AreEqual(new System.DateTime(2026, 12, 16), lendings.Rows[1]["Bo_Time"]);
            StringAssert.Contains("BorrowID=3", Site.Text(site.Get("/Property/Card_OT.aspx?CID=" + file + "&Card=fsqd&RIG=True")));
        }

        /// <summary>A new file entry with that many paper copies, as 172's list adds them (增加份数).</summary>
        internal static long FileWithCopies(Site site, int copies)
        {
            long file = Data.AddFile(0, "档案");
            string list = "/Property/Card_OT.aspx?CID=" + file + "&Card=fsqd&RIG=True";
            site.PostBack(list, Site.Text(site.Get(list)), "ImageButton1.x", "1", new NameValueCollection { { "PSeq", "Add&" + copies }, { "ImageButton1.y", "1" } }).Close();
            return file;
        }

        /// <summary>The 发放 of copy n (the list's spelling of its link) to that receiver, on that date (else the page's, today).</summary>
        internal static string Put(Site site, long file, int n, string receiver, string date = null)
        {
            string path = "/Property/Card_Pa_put.aspx?CID=" + file + "&BorrowID=" + n;
            var fields = new NameValueCollection { { "Borrower", receiver }, { "Address", "档案室" } };
            if (date != null) fields.Add("Bo_Time", date);
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "butSubmit", "确定", fields));
        }
    }
}
