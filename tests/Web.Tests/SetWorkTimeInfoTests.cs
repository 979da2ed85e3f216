using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>QKSystem/SetWorkTimeInfo.aspx?XUID= (written), a user's working hours of each weekday: 154's 工作时间设置.</summary>
    [TestFixture]
    public class SetWorkTimeInfoTests
    {
        [Test]
        public void StoresTheWeekdaysPeriodsAndHours()
        {
            int uid = Data.Register("pw", out string name);
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("href=\"SetWorkTimeInfo.aspx?XUID=" + uid + "\"", Site.Text(site.Get("/QKSystem/ViewPerson.aspx?XUID=" + uid)));
            string path = "/QKSystem/SetWorkTimeInfo.aspx?XUID=" + uid;
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("用户" + name, page);
            var week = new NameValueCollection { { "Weeks$ctl01$WName", "白班" }, { "Weeks$ctl01$StartTime1", "8:00" }, { "Weeks$ctl01$EndTime1", "12:00" },
                { "Weeks$ctl01$StartTime2", "13:00" }, { "Weeks$ctl01$EndTime2", "17:30" }, { "Weeks$ctl06$StartTime1", "9:00" }, { "Weeks$ctl06$EndTime1", "11:00" } };
            StringAssert.Contains("已保存", Site.Text(site.PostBack(path, page, "Button1", "保存", week)));
            page = Site.Text(site.Get(path));
            StringAssert.Contains("value=\"白班\"", page);
            StringAssert.Contains("value=\"17:30\"", page);
            StringAssert.Contains("<td>8.5</td>", page);
            StringAssert.Contains("<td>2</td>", page);
        }

        [Test]
        public void ATimeThatIsNoTimeStoresNothing()
        {
            int uid = Data.Register("pw", out _);
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/QKSystem/SetWorkTimeInfo.aspx?XUID=" + uid;
            var week = new NameValueCollection { { "Weeks$ctl01$WName", "错班" }, { "Weeks$ctl01$StartTime1", "8点" }, { "Weeks$ctl01$EndTime1", "12:00" } };
            StringAssert.Contains("星期一: 8点 不是时间", Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button1", "保存", week)));
            StringAssert.DoesNotContain("错班", Site.Text(site.Get(path)));
        }
    }
}
