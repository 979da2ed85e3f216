using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>073 QKSystem/TravelInfo_Add.aspx (LeaveInfo.aspx's 添加出差 and 编辑): a business trip over days, back to the trips.</summary>
    [TestFixture]
    public class TravelInfoAddTests
    {
        [Test]
        public void ATripOverTwoDaysIsListedAsOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var answer = LeaveInfoAddDayTests.Save(site, "/QKSystem/TravelInfo_Add.aspx?XUID=10001&Date=2030-03-10&Type=Add", new NameValueCollection
            {
                { "WName", "北京出差" }, { "StartDate", "2030-03-10" }, { "StartTime", "9:00" }, { "EndDate", "2030-03-11" }, { "EndTime", "18:00" },
            }, "8");
            Assert.AreEqual("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-03-10&Type=Travel", Site.Follow("/QKSystem/TravelInfo_Add.aspx", answer));
            string list = Site.Text(site.Get("/QKSystem/LeaveInfo.aspx?XUID=10001&Date=2030-03-10&Type=Travel"));
            StringAssert.Contains("北京出差 03/10/2030 09:00 ~ 03/11/2030 18:00", list);
        }
    }
}
