using System.Collections.Specialized;
using System.Net;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>109 QKSystem/LeaveInfo_add.aspx?XUID=&amp;Date=&amp;Type=Add|Edit&amp;Id=: one leave record added, then changed.</summary>
    [TestFixture]
    public class LeaveInfoAddTests
    {
        const string Add = "/QKSystem/LeaveInfo_add.aspx?XUID=10001&Date=2030-01-10&Type=Add";

        static NameValueCollection Fields(string subject, string kind, string start) => new NameValueCollection
        {
            { "WName", subject }, { "Select1", kind }, { "StartDate", "2030-01-10" }, { "StartTime", start },
            { "EndDate", "2030-01-10" }, { "EndTime", "12:00" }, { "Hour1", "3" },
        };

        [Test]
        public void ALeaveIsAddedThenChanged()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var answer = site.PostBack(Add, Site.Text(site.Get(Add)), "__EVENTTARGET", "Button1", Fields("看牙", "203", "9:00"));
            Assert.AreEqual(HttpStatusCode.Found, answer.StatusCode, Site.Text(answer));
            string list = Site.Text(site.Get("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-01-10&Type=Leave"));
            StringAssert.Contains("看牙 [事假]", list);
            string id = System.Text.RegularExpressions.Regex.Match(list, @"Type=Edit&amp;Id=(\d+)").Groups[1].Value;
            string edit = "/QKSystem/LeaveInfo_add.aspx?XUID=10001&Date=2030-01-10&Type=Edit&Id=" + id;
            string page = Site.Text(site.Get(edit));
            StringAssert.Contains("value=\"看牙\"", page);
            site.PostBack(edit, page, "__EVENTTARGET", "Button1", Fields("看牙复诊", "204", "10:00")).Close();
            list = Site.Text(site.Get("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-01-10&Type=Leave"));
            StringAssert.Contains("看牙复诊 [有薪病假]", list);
            StringAssert.Contains("10:00", list);
        }
    }
}
