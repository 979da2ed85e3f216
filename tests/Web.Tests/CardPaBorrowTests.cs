using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using System.Text.RegularExpressions;
using NUnit.Framework;
using static ZaltaTro.ClTo_G;

namespace Web.Tests
{
    /// <summary>310 Property/Card_Pa_Borrow.aspx?CID=&amp;BorrowID=, the paper copies list's 借阅 (Card_OT): copies lent after a confirmation list.</summary>
    [TestFixture]
    public class CardPaBorrowTests
    {
        [Test]
        public void LendsTheCopiesConfirmedAndRefusesOnesLentOrMissing()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "档案");
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            // Two copies, as 172's list adds them (增加份数).
            string list = "/Property/Card_OT.aspx?CID=" + file + "&Card=fsqd&RIG=True";
            site.PostBack(list, Site.Text(site.Get(list)), "ImageButton1.x", "1", new NameValueCollection { { "PSeq", "Add&2" }, { "ImageButton1.y", "1" } }).Close();
            string path = "/Property/Card_Pa_Borrow.aspx?CID=" + file + "&BorrowID=1", page = Site.Text(site.Get(path));
            var fields = new NameValueCollection { { "Input_BorrowId", "1-3" }, { "Borrower", "张三" }, { "Address", "办公室" } };
            page = Site.Text(site.PostBack(path, page, "butSubmit", "确定", fields));
            StringAssert.Contains("借阅确认单", page);
            StringAssert.Contains("顺序:3(不存在)", page);
            fields = new NameValueCollection { { "Borrower", "张三" }, { "CheckBoxList1$0", "1" }, { "CheckBoxList1$1", "2" }, { "cekJB1", "on" } };
            StringAssert.Contains("parent.returnValue=" + file, Site.Text(site.PostBack(path, page, "butSubmit", "确定", fields)));
            var papers = new Cls_GetPapers { OperationUid = Data.Admin, Password = Data.Hash("admin"), CID = file }.GetPapers(ref cn);
            Assert.AreEqual("张三", papers.Rows[0]["Borrower"]);
            Assert.AreEqual("张三", papers.Rows[1]["Borrower"]);
            // The operator's return reminders (one a copy), which 172's 归还 of a copy ends.
            string reminders = "/PromptInfo/PromptInfoSet.aspx?CID=" + file;
            Assert.AreEqual(2, Regex.Matches(Site.Text(site.Get(reminders)), "系统管理员 \\|.*\\[修改\\]").Count);
            site.PostBack(list, Site.Text(site.Get(list)), "PSeq", "Ret&" + papers.Rows[0]["borrowid"]).Close();
            Assert.AreEqual(1, Regex.Matches(Site.Text(site.Get(reminders)), "系统管理员 \\|.*\\[修改\\]").Count);
            page = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "butSubmit", "确定", new NameValueCollection { { "Input_BorrowId", "2" } }));
            StringAssert.Contains("顺序:2(已经借出)", page);
            cn.Dispose();
        }

        [Test]
        public void TheBorrowersReminderWithoutSmsSendsNone()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "档案");
            string list = "/Property/Card_OT.aspx?CID=" + file + "&Card=fsqd&RIG=True";
            site.PostBack(list, Site.Text(site.Get(list)), "ImageButton1.x", "1", new NameValueCollection { { "PSeq", "Add&1" }, { "ImageButton1.y", "1" } }).Close();
            string path = "/Property/Card_Pa_Borrow.aspx?CID=" + file + "&BorrowID=1";
            string page = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "butSubmit", "确定", new NameValueCollection { { "Input_BorrowId", "1" } }));
            // The clerk's reminder by SMS, the borrower's (admin himself) without.
            var fields = new NameValueCollection { { "Borrower", "admin" }, { "CheckBoxList1$0", "1" }, { "cekJB1", "on" }, { "cekJB2", "on" }, { "cekBO1", "on" } };
            StringAssert.Contains("parent.returnValue=" + file, Site.Text(site.PostBack(path, page, "butSubmit", "确定", fields)));
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            var reminders = new ZaltaTro.ClTo_P.Cls_PromptInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Action = "GET", CID = file, StartTime = DateTime.Now, EndTime = DateTime.Now }.PromptInfo(ref cn);
            cn.Dispose();
            Assert.AreEqual(2, reminders.Rows.Count);
            Assert.AreEqual(1, reminders.Select("Promint2 = 1").Length);
        }
    }
}
