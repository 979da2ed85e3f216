using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>251 QKSystem/checkinmain.aspx, the attendance home: the main frame's right frame when MisCheckWork is the home page.</summary>
    [TestFixture]
    public class CheckinMainTests
    {
        [Test]
        public void TheMainFrameOpensTheHomeWithTheUserAndTodaysRecords()
        {
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("MisAllCtrl", "0"))
            using (Data.SysPara("MisCheckWork", "1"))
                StringAssert.Contains("src=\"../QKSystem/CheckinMain.aspx?XUID=10001\"", Site.Text(site.Get("/MisFrame/manage.aspx")));
            string page = Site.Text(site.Get("/QKSystem/CheckinMain.aspx?XUID=10001"));
            StringAssert.Contains("<span id=\"UserCName\">系统管理员</span>", page);
            StringAssert.Contains("src=\"PerSonDateInfo.aspx?DateTime=" + Attendance.Today + "\"", page);
        }

        [Test]
        public void ItsButtonsOpenThePunchInAndOut()
        {
            var site = new Site();
            site.LoginAsAdmin();
            const string path = "/QKSystem/CheckinMain.aspx?XUID=10001";
            string page = Site.Text(site.Get(path));
            using (var r = site.PostBack(path, page, "__EVENTTARGET", "Button1")) Assert.AreEqual(Site.Dir + "/QKSystem/CheckIn.aspx?InOrOut=1", r.Headers["Location"]);
            using (var r = site.PostBack(path, page, "__EVENTTARGET", "Button2")) Assert.AreEqual(Site.Dir + "/QKSystem/CheckIn.aspx?InOrOut=2", r.Headers["Location"]);
        }
    }
}
