using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>154 QKSystem/infoset.ascx, the links of 218's ViewPerson and 138's ViewGroup: what the viewer may manage of that user or group.</summary>
    [TestFixture]
    public class InfoSetTests
    {
        [Test]
        public void AnAdministratorGetsAUsersLinks()
        {
            int uid = Data.Register("pw", out _);
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/QKSystem/ViewPerson.aspx?XUID=" + uid));
            StringAssert.Contains("fGhzw(&#39;UserInfo.aspx?XUID=" + uid + "&#39;,380,290)", page);
            StringAssert.Contains("href=\"DateInfo_Edit.aspx?XUID=" + uid + "\"", page);
            StringAssert.Contains("href=\"TimeInfo_Info.aspx?XUID=" + uid + "&amp;type=TimeInfo\"", page);
            StringAssert.Contains("href=\"Month.aspx\" target=\"_blank\"", page);
        }

        [Test]
        public void AGroupHasNoUserSettingsNorClockRecords()
        {
            int group = Data.AddGroup("组" + System.Guid.NewGuid().ToString("N").Substring(0, 8));
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/QKSystem/ViewGroup.aspx?XUID=" + group));
            StringAssert.DoesNotContain("UserInfo.aspx", page);
            StringAssert.DoesNotContain("DateInfo_Edit.aspx", page);
            StringAssert.Contains("href=\"TimeInfo_Info.aspx?XUID=" + group + "&amp;type=TimeInfo\"", page);
        }

        [Test]
        public void AUserWithoutAttendanceRightsGetsNoLinks()
        {
            Data.Register("pw", out string name);
            var site = new Site();
            site.Login(name, "pw");
            string page = Site.Text(site.Get("/QKSystem/ViewPerson.aspx?XUID=10001"));
            StringAssert.DoesNotContain("TimeInfo_Info.aspx", page);
            StringAssert.DoesNotContain("Month.aspx", page);
            StringAssert.DoesNotContain("DateInfo_Edit.aspx", page);
        }
    }
}
