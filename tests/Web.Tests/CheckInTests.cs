using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>359 QKSystem/CheckIn.aspx, the punch that the attendance home's 签到/签退 open (InOrOut 1 in, 2 out).</summary>
    [TestFixture]
    public class CheckInTests
    {
        [Test]
        public void APunchIsRecordedAndShownInTheDaysRecords()
        {
            Site site = Attendance.NewUser(out int uid);
            Attendance.Plan(uid, DateTime.Today, DateTime.Today.AddDays(1).AddSeconds(-1));
            string answer = Attendance.Punch(site, 1, "00-11-22-33-44-55");
            Assert.AreEqual("<script>window.location='CheckinMain.aspx?XUID=" + uid + "';</script>", answer);
            StringAssert.Contains("<td>迟到,未打卡</td>", Attendance.Day(site));
        }

        [Test]
        public void WithoutTheMachinesAddressNothingIsPunched()
        {
            Site site = Attendance.NewUser(out int uid);
            Attendance.Plan(uid, DateTime.Today, DateTime.Today.AddDays(1).AddSeconds(-1));
            StringAssert.StartsWith("<script>alert('获取机器识标失败!');", Attendance.Punch(site, 1, "Mac"));
            StringAssert.Contains("<td>未打卡,未打卡</td>", Attendance.Day(site));
        }

        [Test]
        public void APunchFromAnotherMachineThanTheRegisteredOneIsRefused()
        {
            Site site = Attendance.NewUser(out int uid);
            Attendance.Plan(uid, DateTime.Today, DateTime.Today.AddDays(1).AddSeconds(-1));
            var admin = new Site();
            admin.LoginAsAdmin();
            UserInfoTests.Save(admin, uid, "2020-03-01", "0", ""); // his machine AA-BB
            StringAssert.StartsWith("<script>alert('打卡失败');", Attendance.Punch(site, 1, "AA-BB-CC-DD-EE-FF"));
            StringAssert.Contains("<td>未打卡,未打卡</td>", Attendance.Day(site));
            // The browser's WMI writes the address with colons.
            Assert.AreEqual("<script>window.location='CheckinMain.aspx?XUID=" + uid + "';</script>", Attendance.Punch(site, 1, "aa:bb"));
            StringAssert.Contains("<td>迟到,未打卡</td>", Attendance.Day(site));
        }

        [Test]
        public void OnADayWithoutAPlanThePunchFails()
        {
            Site site = Attendance.NewUser(out int uid);
            StringAssert.StartsWith("<script>alert('打卡失败');", Attendance.Punch(site, 2, "00-11-22-33-44-55"));
        }
    }

    /// <summary>The attendance tests' data: a new user logged in, his plan of a day (KQWorkTimeInfo, which 190/239 write), his punches.</summary>
    static class Attendance
    {
        public static string Today { get { return DateTime.Today.ToShortDateString(); } }

        public static Site NewUser(out int uid)
        {
            uid = Data.Register("pw", out string name);
            var site = new Site();
            site.Login(name, "pw");
            return site;
        }

        /// <summary>Plans the periods given (start, end, start, end ...) for user uid, on the first start's day; gives the day's ID.</summary>
        public static long Plan(int uid, params DateTime[] times)
        {
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var cmd = new SqlCommand("insert into KQWorkTimeInfo (UID, WorkDate, WName, Part, KQType, Whour, PlanHour, OHour, VHour, StartTime1, EndTime1, StartTime2, EndTime2) values (@UID, @Day, '白班', @Part, 0, 8, 8, 0, 0, @S1, @E1, @S2, @E2)", cn);
                cmd.Parameters.AddWithValue("@UID", uid);
                cmd.Parameters.AddWithValue("@Day", times[0].Date);
                cmd.Parameters.AddWithValue("@Part", times.Length / 2);
                for (int i = 0; i < 4; i++) cmd.Parameters.AddWithValue((i % 2 == 0 ? "@S" : "@E") + (i / 2 + 1), i < times.Length ? (object)times[i] : DBNull.Value);
                cmd.ExecuteNonQuery();
                return Convert.ToInt64(new SqlCommand("select max(ID) from KQWorkTimeInfo", cn).ExecuteScalar());
            }
        }

        public static string Punch(Site site, int inOrOut, string mac)
        {
            string path = "/QKSystem/CheckIn.aspx?InOrOut=" + inOrOut;
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "CheckTime", new NameValueCollection { { "txtMACAddr", mac } }));
        }

        /// <summary>The logged-in user's records of today (048 PerSonDateInfo.aspx, the home's frame).</summary>
        public static string Day(Site site)
        {
            return Site.Text(site.Get("/QKSystem/PerSonDateInfo.aspx?DateTime=" + Today));
        }
    }
}
