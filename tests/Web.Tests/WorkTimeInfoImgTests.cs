using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>129 QKSystem/WorkTimeInfoImg.aspx?XUID=&amp;DateTime= (251's frame, the WorkTimeInfoImg.ascx of 334 and 121): the week's work periods.</summary>
    [TestFixture]
    public class WorkTimeInfoImgTests
    {
        [Test]
        public void TheWeekShowsThePlannedDayAndTheEmptyOnes()
        {
            var site = new Site();
            site.LoginAsAdmin();
            TimeInfoTests.NightShift(site, "2030-07-10").Close();
            string week = Site.Text(site.Get("/QKSystem/WorkTimeInfoImg.aspx?XUID=10001&DateTime=2030-07-10"));
            StringAssert.Contains("星期三[07/10/2030] ", week);
            StringAssert.Contains("（20:00～23:00）", week);
            StringAssert.Contains("（没有工作计划）", week);
        }
    }
}
