using System.Collections.Specialized;
using System.Net;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>239 QKSystem/TimeInfo.aspx (LeaveInfo.aspx's 添加工作时段 and 编辑): one day's work periods.</summary>
    [TestFixture]
    public class TimeInfoTests
    {
        /// <summary>Gives user 10001 the day with two periods, 20:00-23:00 and 23:30-23:50, through the page; gives the answer.</summary>
        public static HttpWebResponse NightShift(Site site, string day)
        {
            string path = "/QKSystem/TimeInfo.aspx?XUID=10001&Date=" + day + "&Type=Add";
            return site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1", new NameValueCollection
            {
                { "WName", "夜班" }, { "WorkDate", day }, { "StartY", "30" }, { "EndY", "30" },
                { "XC11", "on" }, { "XT11a", "20:00" }, { "XT11b", "23:00" }, { "XC12", "on" }, { "XT12a", "23:30" }, { "XT12b", "23:50" },
            });
        }

        [Test]
        public void ADayGetsTwoPeriods()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var answer = NightShift(site, "2030-06-12");
            Assert.AreEqual("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-06-12&Type=TimeInfo", Site.Follow("/QKSystem/TimeInfo.aspx", answer));
            string days = Site.Text(site.Get("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-06-12&Type=TimeInfo"));
            StringAssert.Contains("06/12/2030 夜班", days);
            StringAssert.Contains("第2时间段</td></tr><tr><td>(23:30~23:50)", days);
        }

        [Test]
        public void PeriodsTickedWithAGapAreKeptInTurn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/QKSystem/TimeInfo.aspx?XUID=10001&Date=2030-06-13&Type=Add";
            site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1", new NameValueCollection
            {
                { "WName", "早晚班" }, { "WorkDate", "2030-06-13" }, { "StartY", "30" }, { "EndY", "30" },
                { "XC11", "on" }, { "XT11a", "8:00" }, { "XT11b", "12:00" }, { "XC13", "on" }, { "XT13a", "13:00" }, { "XT13b", "17:00" },
            });
            string days = Site.Text(site.Get("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-06-13&Type=TimeInfo"));
            StringAssert.Contains("第2时间段</td></tr><tr><td>(13:00~17:00)", days);
        }
    }
}
