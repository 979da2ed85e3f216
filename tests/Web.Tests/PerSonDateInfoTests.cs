using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>048 QKSystem/PerSonDateInfo.aspx?DateTime=, the home's frame: the user's periods of a day, his punches, their state.</summary>
    [TestFixture]
    public class PerSonDateInfoTests
    {
        [Test]
        public void EachPlannedPeriodHasItsRow()
        {
            Site site = Attendance.NewUser(out int uid);
            DateTime day = DateTime.Today;
            Attendance.Plan(uid, day.AddHours(9), day.AddHours(12), day.AddHours(13), day.AddHours(18));
            string page = Attendance.Day(site);
            StringAssert.Contains("当日工时8小时", page);
            StringAssert.Contains("<td>1</td>", page);
            StringAssert.Contains("<td>2</td>", page);
            Assert.AreEqual(2, System.Text.RegularExpressions.Regex.Matches(page, "<td>未打卡,未打卡</td>").Count);
        }

        [Test]
        public void ADayWithoutAPlanShowsNothing()
        {
            Site site = Attendance.NewUser(out int uid);
            string page = Attendance.Day(site);
            StringAssert.DoesNotContain("当日工时", page);
            StringAssert.DoesNotContain("<table", page);
        }
    }
}
