using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>147 QKSystem/cheackin_tool.aspx, the punch a tool sends with the machine's address in the query.</summary>
    [TestFixture]
    public class CheackinToolTests
    {
        [Test]
        public void ThePunchIsRecordedAndTheHomeOpens()
        {
            Site site = Attendance.NewUser(out int uid);
            Attendance.Plan(uid, DateTime.Today, DateTime.Today.AddDays(1).AddSeconds(-1));
            using (var r = site.Get("/QKSystem/cheackin_tool.aspx?InOrOut=2&txtMACAddr=00-11-22-33-44-55"))
                Assert.AreEqual(Site.Dir + "/QKSystem/CheckinMain.aspx?XUID=" + uid, r.Headers["Location"]);
            StringAssert.Contains("<td>未打卡,早退</td>", Attendance.Day(site));
        }
    }
}
