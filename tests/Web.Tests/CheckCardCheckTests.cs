using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>010 CheckCard/Check.aspx?type=0|1, the punch that main.aspx's 上班打卡/下班打卡 open.</summary>
    [TestFixture]
    public class CheckCardCheckTests
    {
        [Test]
        public void ThePageStartsThePunchAtOnce()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/CheckCard/Check.aspx?type=0"));
            StringAssert.Contains("<Script>var hand=setTimeout('Click()',0);</Script>", page);
            StringAssert.Contains("function Click()", page);
        }
    }
}
