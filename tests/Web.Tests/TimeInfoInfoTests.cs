using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>121 QKSystem/TimeInfo_Info.aspx?XUID=&amp;Date= (154's 工作时间安排, 190's return): a month's work-time plans, each with 编辑 and 删除 (by a user who manages the planned user's attendance).</summary>
    [TestFixture]
    public class TimeInfoInfoTests
    {
        [Test]
        public void APlanIsListedAndDeleted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            TimeInfoAddTests.Plan(site, "中班", "2030-10-20", "2030-10-22").Close();
            string list = Site.Text(site.Get("/QKSystem/TimeInfo_Info.aspx?XUID=10001&Date=2030-10-20"));
            StringAssert.Contains("中班 [正常] 10/20/2030 ~ 10/22/2030", list);
            string delete = HttpUtility.HtmlDecode(Regex.Match(list, "href='([^']*EditType=DellTime[^']*)'").Groups[1].Value);
            // a user who does not manage the administrator's attendance deletes nothing
            var user = new Site();
            Data.Register("pw", out string login);
            user.Login(login, "pw");
            user.Get("/QKSystem/" + delete).Close();
            StringAssert.Contains("中班", Site.Text(site.Get("/QKSystem/TimeInfo_Info.aspx?XUID=10001&Date=2030-10-20")));
            StringAssert.DoesNotContain("中班", Site.Text(site.Get("/QKSystem/" + delete)));
        }
    }
}
