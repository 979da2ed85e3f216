using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using NUnit.Framework;
using ZaltaTro;

namespace Web.Tests
{
    /// <summary>
    /// 033 ProcessMail/leadermailbox.aspx?sv=&amp;db=&amp;leader=, the leader mailbox (reached by address): the leaders of its
    /// SysInitVal.ini ([CB_Leader]; admin is in avr), and the letters (files) made between the dates, a leader's those whose
    /// extra field "(his name)意见" holds a value.
    /// </summary>
    [TestFixture]
    public class LeaderMailboxTests
    {
        const string Page = "/ProcessMail/leadermailbox.aspx?sv=127.0.0.1%2c1433&db=quatatix&leader=";
        static readonly string Today = DateTime.Now.ToString("yyyy-MM-dd"), Tomorrow = DateTime.Now.AddDays(1).ToString("yyyy-MM-dd");

        [Test]
        public void AUserInAvrSeesEveryLeader()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get(Page + "all"));
            StringAssert.Contains("&leader=leader1&DispType=0\">张三</a>", page);
            StringAssert.Contains("&leader=leader2&DispType=0\">李四</a>", page);
        }

        [Test]
        public void ALeaderSeesTheLettersWithHisOpinion()
        {
            string key = Guid.NewGuid().ToString("N");
            long mine = Letter("来信甲 " + key, "张三意见", "同意");
            Letter("来信乙 " + key, "李四意见", "同意");
            var site = new Site();
            site.LoginAsAdmin();
            string page = Dates(site, "leader1", Today, Tomorrow);
            StringAssert.Contains("cid=" + mine + "\" target=\"_blank\">来信甲 " + key + "</a>", page);
            StringAssert.DoesNotContain("来信乙 " + key, page);
            StringAssert.Contains("来信乙 " + key, Dates(site, "all", Today, Tomorrow));
        }

        [Test]
        public void TheDatesChooseTheLettersAndAPageThatIsNoNumberIsTheFirst()
        {
            string key = Guid.NewGuid().ToString("N");
            Letter("来信 " + key, "备注", "");
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get(Page + "all"));
            var fields = new NameValueCollection { { "startDate", Today }, { "endDate", Tomorrow }, { "txtPage", "一" }, { "goPage.y", "1" } };
            page = Site.Text(site.PostBack(Page + "all", page, "goPage.x", "1", fields));
            StringAssert.Contains("来信 " + key, page);
            StringAssert.Contains("size=\"3\" value=\"1\"", page);
            StringAssert.DoesNotContain("来信 " + key, Dates(site, "all", "2000-01-01", "2000-02-01"));
        }

        [Test]
        public void ALetterUploadedTodayIsInTheFirstView()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string subject = "来信" + Guid.NewGuid().ToString("N").Substring(0, 8);
            long letter = UpdatafileTests.Upload(site, AddCategoryTests.Category(site), subject + ".txt", new byte[] { 65 });
            // Its dates are a month ago to today (the day alone: to its end).
            StringAssert.Contains("cid=" + letter + "\" target=\"_blank\">" + subject + "</a>", Site.Text(site.Get(Page + "all")));
        }

        /// <summary>The page of leader (all: every letter) after its dates are set and 首页 is clicked.</summary>
        static string Dates(Site site, string leader, string from, string to)
        {
            string page = Site.Text(site.Get(Page + leader));
            return Site.Text(site.PostBack(Page + leader, page, "__EVENTTARGET", "LinkButton1", new NameValueCollection { { "startDate", from }, { "endDate", to } }));
        }

        /// <summary>A new file (a letter) whose extra field 1 is named name and holds value; gives its ID.</summary>
        static long Letter(string subject, string name, string value)
        {
            long cid = Data.AddFile(0, subject);
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var add = new ClTo_U.Cls_UpdateOtherField { OperationUid = Data.Admin, Password = Data.Hash("admin"), CID = cid, Sequence = 1, OldSequence = -1, Name = name, OfType = "0", SubItems = "", Value = value };
                var c = cn;
                Assert.AreEqual(1, add.UpdateOtherField(ref c));
            }
            return cid;
        }
    }
}
