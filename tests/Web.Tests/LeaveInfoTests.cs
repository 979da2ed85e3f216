using System.Collections.Specialized;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>334 QKSystem/LeaveInfo.aspx?XUID=&amp;Date=&amp;Type=Leave|Travel|TimeInfo: a month's leave, trips or work periods, with their 删除 links.</summary>
    [TestFixture]
    public class LeaveInfoTests
    {
        [Test]
        public void ATripIsDeletedByItsLink()
        {
            var site = new Site();
            site.LoginAsAdmin();
            LeaveInfoAddDayTests.Save(site, "/QKSystem/TravelInfo_Add.aspx?XUID=10001&Date=2030-04-10&Type=Add", new NameValueCollection
            {
                { "WName", "广州出差" }, { "StartDate", "2030-04-10" }, { "StartTime", "9:00" }, { "EndDate", "2030-04-10" }, { "EndTime", "18:00" },
            }, "8").Close();
            const string month = "/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-04-10&Type=Travel";
            string list = Site.Text(site.Get(month));
            StringAssert.Contains("广州出差", list);
            string delete = HttpUtility.HtmlDecode(Regex.Match(list, "href=\"([^\"]*EditType=DellTravel[^\"]*)\"").Groups[1].Value);
            StringAssert.DoesNotContain("广州出差", Site.Text(site.Get("/QKSystem/" + delete)));
        }
    }
}
