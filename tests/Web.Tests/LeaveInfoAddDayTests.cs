using System.Collections.Specialized;
using System.Net;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>194 QKSystem/LeaveInfo_addDay.aspx (LeaveInfo.aspx's 添加 and 编辑): a leave over days, a row a day, kept as one entry.</summary>
    [TestFixture]
    public class LeaveInfoAddDayTests
    {
        /// <summary>Fills the form, lays out its days (按时间段设置), gives each day's hours and saves; gives the answer.</summary>
        public static HttpWebResponse Save(Site site, string path, NameValueCollection fields, string hours)
        {
            string days = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "LinkButton1", fields));
            var all = new NameValueCollection(fields);
            foreach (Match m in Regex.Matches(days, "name=\"([^\"]*\\$WorkHour)\"")) all[m.Groups[1].Value] = hours;
            return site.PostBack(path, days, "__EVENTTARGET", "Button1", all);
        }

        [Test]
        public void ALeaveOverThreeDaysIsOneEntry()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var answer = Save(site, "/QKSystem/LeaveInfo_addDay.aspx?XUID=10001&Date=2030-02-10&Type=Add", new NameValueCollection
            {
                { "WName", "探亲" }, { "Select1", "221" }, { "StartDate", "2030-02-10" }, { "StartTime", "8:00" },
                { "EndDate", "2030-02-12" }, { "EndTime", "17:00" },
            }, "8");
            Assert.AreEqual("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-02-10&Type=Leave", Site.Follow("/QKSystem/LeaveInfo_addDay.aspx", answer));
            string list = Site.Text(site.Get("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-02-10&Type=Leave"));
            StringAssert.Contains("探亲 [探亲假] 02/10/2030 08:00 ~ 02/12/2030 17:00", list);
            StringAssert.Contains("24小时", list);
            Assert.AreEqual(1, Regex.Matches(list, "Type=Edit").Count);
        }
    }
}
