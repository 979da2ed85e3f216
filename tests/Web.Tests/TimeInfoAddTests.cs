using System.Collections.Specialized;
using System.Net;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>190 QKSystem/TimeInfo_Add.aspx (TimeInfo_Info.aspx's 添加 and 编辑): a work-time plan over dates, one period a day.</summary>
    [TestFixture]
    public class TimeInfoAddTests
    {
        /// <summary>Plans WName from start to end (8:00-17:00, 8 planned hours a day) as the page's buttons do; gives the answer.</summary>
        public static HttpWebResponse Plan(Site site, string name, string start, string end)
        {
            string path = "/QKSystem/TimeInfo_Add.aspx?XUID=10001&Date=" + start + "&Type=Add";
            var fields = new NameValueCollection { { "WName", name }, { "Select1", "50" }, { "Select2", "1" }, { "StartY", "30" }, { "StartDate", start }, { "EndDate", end } };
            string days = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button3", fields));
            string[] values = { "XC11", "on", "XT11a", "8:00", "XT11b", "17:00", "planHour", "8", "OHour", "0", "VHour", "0" };
            for (int i = 0; i < values.Length; i += 2)
                foreach (Match m in Regex.Matches(days, "name=\"([^\"]*\\$" + values[i] + ")\"")) fields[m.Groups[1].Value] = values[i + 1];
            return site.PostBack(path, days, "__EVENTTARGET", "Button1", fields);
        }

        [Test]
        public void APlanOverTwoDaysGivesEachDayItsPeriod()
        {
            var site = new Site();
            site.LoginAsAdmin();
            // Its markup names no charset: the header does, else a browser posts the Chinese name as character references (a 500).
            using (var page = site.Get("/QKSystem/TimeInfo_Add.aspx?XUID=10001&Date=2030-05-06&Type=Add")) Assert.AreEqual("text/html; charset=utf-8", page.ContentType);
            var answer = Plan(site, "早班", "2030-05-06", "2030-05-07");
            Assert.AreEqual("/QKSystem/TimeInfo_Info.aspx?XUID=10001&Date=2030-05-06", Site.Follow("/QKSystem/TimeInfo_Add.aspx", answer));
            string days = Site.Text(site.Get("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-05-06&Type=TimeInfo"));
            foreach (string day in new[] { "05/06/2030", "05/07/2030" })
                StringAssert.IsMatch(day + @" 早班 <table[^>]*><tr><td>第1时间段</td></tr><tr><td>\(08:00~17:00\)", days);
        }
    }
}
