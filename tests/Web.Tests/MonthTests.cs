using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>271 QKSystem/Month.aspx (154's 考勤汇总): the attendance summary of a date range, by department and user.</summary>
    [TestFixture]
    public class MonthTests
    {
        [Test]
        public void AnAttendanceAdministratorSeesTheMonthsDays()
        {
            var site = new Site();
            site.LoginAsAdmin();
            const string user = "/QKSystem/UserInfo.aspx?XUID=10001";
            site.PostBack(user, Site.Text(site.Get(user)), "Button1", "保存", new NameValueCollection
                { { "WorkId", "A01" }, { "workType", "0" }, { "TextBox1", "2020-03-01" }, { "TextBox2", "5" }, { "UserType", "1" } }).Close();
            TimeInfoAddTests.Plan(site, "白班", "2030-09-02", "2030-09-03").Close();
            string page = Site.Text(site.Get("/QKSystem/Month.aspx"));
            string report = Site.Text(site.PostBack("/QKSystem/Month.aspx", page, "Button1", "统计", new NameValueCollection
                { { "Select1", "0" }, { "StartTime", "2030-09-01" }, { "EndTime", "2030-09-30" } }));
            StringAssert.Contains("起止日期:09/01/2030至09/30/2030", report);
            StringAssert.Contains("<td>系统管理员</td><td>03/01/2020</td>", report);
            StringAssert.Contains("<td>&nbsp2日</td>", report);
            StringAssert.Contains("<td>总计</td>", report);
        }

        [Test]
        public void ADayOpenedForEditingCountsNoHours()
        {
            int uid = Data.Register("pw", out string name);
            var site = new Site();
            site.LoginAsAdmin();
            DataInfoAllTests.SetLevel(site, 10001, "1", "");
            site.Get("/QKSystem/DateInfo_Edit.aspx?XUID=" + uid).Close();
            StringAssert.Contains("<td>用户" + name + "</td>", Site.Text(site.Get("/QKSystem/Month.aspx")));
        }
    }
}
