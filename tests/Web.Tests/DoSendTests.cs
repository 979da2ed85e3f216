using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using System.Web;
using _mireMexSMS;
using NUnit.Framework;
using static ZaltaTro.ClTo_S;

namespace Web.Tests
{
    /// <summary>
    /// 262 SMS/doSend.aspx: sends one short message through the site's modem (the stand-in on
    /// /tmp/ttyGSM0 that test.sh starts, keeping what it sends in data/test/modem/sent.pdu) and answers
    /// with the count of messages sent and failed.
    /// </summary>
    [TestFixture, NonParallelizable]
    public class DoSendTests
    {
        static readonly string SentFile = Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../../data/test/modem/sent.pdu");

        static string[] Sent() { return File.Exists(SentFile) ? File.ReadAllLines(SentFile) : new string[0]; }

        static string DoSend(string numbers, string text, Site site = null)
        {
            if (site == null)
            {
                site = new Site();
                site.LoginAsAdmin();
            }
            HttpWebResponse r = site.Get("/SMS/doSend.aspx?RecvMpNum=" + HttpUtility.UrlEncode(numbers) + "&Message=" + HttpUtility.UrlEncode(text));
            Assert.AreEqual(HttpStatusCode.OK, r.StatusCode);
            return Site.Text(r);
        }

        [Test]
        public void SendsTheMessageThroughTheModem()
        {
            int before = Sent().Length;
            string answer = DoSend("13912345678", "明天九点开会");
            StringAssert.StartsWith("短信息发送完毕!(成功发送:1,失败发送:0)", answer);
            string[] sent = Sent();
            Assert.AreEqual(before + 1, sent.Length);
            Assert.AreEqual(new PDUDeCoding().smsDecodedsms("+8613800100500", "13912345678", "明天九点开会"), sent[before]);
        }

        [Test]
        public void TwoSendsAtOnceEachGoToTheirOwnNumbersWithTheirOwnText()
        {
            Site a = new Site(), b = new Site();
            a.LoginAsAdmin();
            b.LoginAsAdmin();
            string tag = Guid.NewGuid().ToString("N").Substring(0, 6);
            int before = Sent().Length;
            Task.WaitAll(Task.Run(() => DoSend("13912345671,13912345672,13912345673,13912345674", "甲" + tag, a)),
                Task.Run(() => DoSend("13912345675,13912345676,13912345677,13912345678", "乙" + tag, b)));
            string[] sent = Sent().Skip(before).ToArray();
            var filed = new List<string>();
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var read = new SqlCommand("select Mphone, Subject from SMS where Subject like @Tag", cn);
                read.Parameters.AddWithValue("@Tag", "%" + tag);
                using (var r = read.ExecuteReader()) while (r.Read()) filed.Add(r[0] + " " + r[1]);
            }
            for (int i = 1; i <= 8; i++)
            {
                string number = "1391234567" + i, text = (i <= 4 ? "甲" : "乙") + tag;
                Assert.AreEqual(1, sent.Count(p => p == new PDUDeCoding().smsDecodedsms("+8613800100500", number, text)), number + " sent");
                Assert.AreEqual(1, filed.Count(f => f == number + " " + text), number + " filed");
            }
        }

        [Test]
        public void ANumberThatIsNoMobileNumberIsNotSent()
        {
            int before = Sent().Length;
            StringAssert.StartsWith("短信息发送完毕!(成功发送:0,失败发送:1)", DoSend("12345", "不会发出"));
            Assert.AreEqual(before, Sent().Length);
        }

        [Test]
        public void TheNextSendOfTheSessionIsStillFiledUnderItsUser()
        {
            // ZaltaTro keeps the operator of its classes in the session: the send must leave the user's there.
            var site = new Site();
            site.LoginAsAdmin();
            string text = "第二条" + Guid.NewGuid().ToString("N").Substring(0, 6);
            DoSend("13912345678", "第一条", site);
            DoSend("13912345678", text, site);
            var sent = new Cls_SMSsendGet { OperationUid = 10001, Password = "21232F297A57A5A743894A0E4A801FC3", Status = 9 };
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                SqlConnection conn = cn;
                DataRow row = sent.SMSsendGet(ref conn).Rows.Cast<DataRow>().Single(r => r["Subject"].Equals(text));
                Assert.AreEqual(10001, row["oUid"]);
            }
        }
    }
}
