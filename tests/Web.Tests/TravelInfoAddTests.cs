using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>073 QKSystem/TravelInfo_Add.aspx (LeaveInfo.aspx's 添加出差 and 编辑): a business trip over days, back to the trips.</summary>
    [TestFixture]
    public class TravelInfoAddTests
    {
        [Test]
        public void ATripOverTwoDaysIsListedAsOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var answer = LeaveInfoAddDayTests.Save(site, "/QKSystem/TravelInfo_Add.aspx?XUID=10001&Date=2030-03-10&Type=Add", new NameValueCollection
            {
                { "WName", "北京出差" }, { "StartDate", "2030-03-10" }, { "StartTime", "9:00" }, { "EndDate", "2030-03-11" }, { "EndTime", "18:00" },
            }, "8");
            Assert.AreEqual("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-03-10&Type=Travel", Site.Follow("/QKSystem/TravelInfo_Add.aspx", answer));
            string list = Site.Text(site.Get("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-03-10&Type=Travel"));
            StringAssert.Contains("北京出差 03/10/2030 09:00 ~ 03/11/2030 18:00", list);
        }

        static string Save(Site site, string subject, string start, string startTime, string end, string endTime)
        {
            string path = "/QKSystem/TravelInfo_Add.aspx?XUID=10001&Date=" + start + "&Type=Add";
            return Site.Follow("/QKSystem/TravelInfo_Add.aspx", LeaveInfoAddDayTests.Save(site, path, new NameValueCollection
            {
                { "WName", subject }, { "StartDate", start }, { "StartTime", startTime }, { "EndDate", end }, { "EndTime", endTime },
            }, "8"));
        }

        [Test]
        public void ATripOverTheNewYearKeepsItsDayInTheNewYear()
        {
            var site = new Site();
            site.LoginAsAdmin();
            Assert.AreEqual("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-12-31&Type=Travel", Save(site, "年底出差", "2030-12-31", "9:00", "2031-01-01", "18:00"));
            StringAssert.Contains("年底出差 01/01/2031 00:00 ~ 01/01/2031 18:00", Site.Text(site.Get("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2031-01-01&Type=Travel")));
        }

        [Test]
        public void ATripEndingInTheAfternoonKeepsTheTripOfTheNextMorning()
        {
            var site = new Site();
            site.LoginAsAdmin();
            Save(site, "回访", "2030-05-21", "9:00", "2030-05-21", "12:00");
            Save(site, "拜访", "2030-05-20", "9:00", "2030-05-20", "17:00");
            string list = Site.Text(site.Get("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-05-20&Type=Travel"));
            StringAssert.Contains("拜访 05/20/2030 09:00 ~ 05/20/2030 17:00", list);
            StringAssert.Contains("回访 05/21/2030 09:00 ~ 05/21/2030 12:00", list);
        }
    }
}
