using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>104 QKSystem/DateInfo_Edit.aspx?XUID=&amp;DateTime=, where an administrator sees and corrects a user's day (154's link 修改考勤).</summary>
    [TestFixture]
    public class DateInfoEditTests
    {
        static Site Admin()
        {
            var site = new Site();
            site.LoginAsAdmin();
            return site;
        }

        [Test]
        public void TheDayShowsEachPeriodWithItsEditLinks()
        {
            int uid = Data.Register("pw", out string name);
            long day = Attendance.Plan(uid, DateTime.Today.AddHours(9), DateTime.Today.AddHours(18));
            string page = Site.Text(Admin().Get("/QKSystem/DateInfo_Edit.aspx?XUID=" + uid + "&DateTime=" + Attendance.Today));
            StringAssert.Contains("EditTime.aspx?Id=" + day + "&XUID=" + uid + "&Date=" + Attendance.Today + "&Time=11", page);
            StringAssert.Contains("EditTime.aspx?Id=" + day + "&XUID=" + uid + "&Date=" + Attendance.Today + "&Time=12", page);
            StringAssert.Contains("EditHour.aspx?Id=" + day + "&amp;Date=" + Attendance.Today, page);
            StringAssert.Contains("当日工时8小时", page);
        }

        [Test]
        public void ADayWithoutAPlanGetsAnEmptyOne()
        {
            int uid = Data.Register("pw", out string name);
            StringAssert.Contains("当日工时0小时", Site.Text(Admin().Get("/QKSystem/DateInfo_Edit.aspx?XUID=" + uid)));
        }

        [Test]
        public void ThePreviousDayIsOpened()
        {
            int uid = Data.Register("pw", out string name);
            var site = Admin();
            string path = "/QKSystem/DateInfo_Edit.aspx?XUID=" + uid;
            using (var r = site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "LinkButton1"))
                Assert.AreEqual("DateInfo_Edit.aspx?DateTime=" + DateTime.Today.AddDays(-1).ToShortDateString() + "&XUID=" + uid, r.Headers["Location"].Substring((Site.Dir + "/QKSystem/").Length));
        }

        [Test]
        public void ANoteFromTheDialogShowsAsTypedWhenTheDialogPostsThePageBack()
        {
            int uid = Data.Register("pw", out string name);
            long day = Attendance.Plan(uid, DateTime.Today.AddHours(9), DateTime.Today.AddHours(18));
            var site = Admin();
            string path = "/QKSystem/DateInfo_Edit.aspx?XUID=" + uid + "&DateTime=" + Attendance.Today;
            string page = Site.Text(site.Get(path));
            string edit = "/QKSystem/EditTime.aspx?Id=" + day + "&XUID=" + uid + "&Date=" + Attendance.Today + "&Time=11";
            site.PostBack(edit, Site.Text(site.Get(edit)), "__EVENTTARGET", "Button1", new NameValueCollection { { "Text1", "08:55" }, { "TextArea1", "迟到<5分钟" } }).Close();
            StringAssert.Contains("第一时段上班，迟到&lt;5分钟<br />", Site.Text(site.PostBack(path, page, "__EVENTTARGET", "")));
        }

        [Test]
        public void WithoutAUserItGoesToTheList()
        {
            using (var r = Admin().Get("/QKSystem/DateInfo_Edit.aspx?XUID=0")) Assert.AreEqual(Site.Dir + "/QKSystem/ViewAll.aspx?XUID=0", r.Headers["Location"]);
        }
    }
}
