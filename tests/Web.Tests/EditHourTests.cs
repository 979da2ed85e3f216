using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>022 QKSystem/EditHour.aspx?Id=&amp;Date= (104's 修改工时 dialog): a day's planned, overtime and leave hours.</summary>
    [TestFixture]
    public class EditHourTests
    {
        [Test]
        public void TheHoursAreKept()
        {
            var site = new Site();
            site.LoginAsAdmin();
            TimeInfoTests.NightShift(site, "2030-08-14").Close();
            string days = Site.Text(site.Get("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-08-14&Type=TimeInfo"));
            string path = "/QKSystem/EditHour.aspx?Id=" + Regex.Match(days, @"Type=Edit&amp;Id=(\d+)").Groups[1].Value + "&Date=2030-08-14";
            string answer = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1",
                new NameValueCollection { { "Text1", "8" }, { "Text2", "2.5" }, { "Text3", "1" }, { "TextArea1", "加班" } }));
            StringAssert.Contains("dialogArguments.document.forms[0].submit();window.close();", answer);
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("id=\"Text2\" type=\"text\" value=\"2.5\"", page);
            StringAssert.Contains("id=\"Text3\" type=\"text\" value=\"1\"", page);
        }
    }
}
