using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using System.Text;
using _mireMexSMS;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>160 ProcessMail/StopProcess.aspx?CID=&amp;BatChID=, a process mail's flow ended with a reason.</summary>
    [TestFixture]
    public class StopProcessTests
    {
        [Test]
        public void EndsTheStepsStillOpenAndNotesTheReason()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long first = NewMail(), second = NewMail();
            StringAssert.StartsWith("<script>alert('流程成功终止!');</script>", Stop(site, first, "重复提交"));
            Stop(site, second, "已撤回");
            // Stopped again: no step is open, so no second note.
            Stop(site, first, "再次终止");
            // The writer's 提交 stays finished (2), the open 审批 is stopped (4).
            Assert.AreEqual("2,4", Query("select group_concat(ProcessState) from MailTo where CID = @CID", first));
            Assert.AreEqual("1", Query("select count(*) from DayBook where CID = @CID and Process = '终止流程'", first));
            StringAssert.EndsWith("终止原因:<br>重复提交", Query(Note, first));
            StringAssert.EndsWith("终止原因:<br>已撤回", Query(Note, second));
        }

        const string Note = "select f.ConTent from DayBook d join DAYBOOKFILES f on f.ID = d.ID where d.CID = @CID and d.Process = '终止流程'";

        static string Stop(Site site, long mail, string reason)
        {
            string path = "/ProcessMail/StopProcess.aspx?CID=" + mail + "&BatChID=1";
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "button", "终止流程", new NameValueCollection { { "TextArea1", reason } }));
        }

        static SqlConnection Open()
        {
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            return cn;
        }

        /// <summary>A process mail as a "P#admin#admin#subject#admin#审批" message makes it: its 提交 step finished, 审批 in progress; gives its entry.</summary>
        static long NewMail()
        {
            string subject = "请审批" + Guid.NewGuid().ToString("N").Substring(0, 6);
            using (var cn = Open())
            {
                Assert.IsTrue(new DBMail { TempConn = cn, UID = Data.Admin, PSW = Data.Hash("admin") }.M_NewMail(new[] { "admin", "admin", subject, "admin", "审批" }));
                return Convert.ToInt64(new SqlCommand("select ID from Catalog where Subject = @s", cn) { Parameters = { new SqlParameter("@s", subject) } }.ExecuteScalar());
            }
        }

        static string Query(string sql, long mail)
        {
            using (var cn = Open())
            {
                object v = new SqlCommand(sql, cn) { Parameters = { new SqlParameter("@CID", mail) } }.ExecuteScalar();
                return v is byte[] b ? Encoding.GetEncoding("gb2312").GetString(b) : Convert.ToString(v);
            }
        }
    }
}
