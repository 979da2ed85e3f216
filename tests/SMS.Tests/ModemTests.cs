using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Threading;
using _mireMexSMS;
using NUnit.Framework;
using static ZaltaTro.ClTo_S;

namespace SMS.Tests
{
    /// <summary>
    /// SMS against the modem stand-in (stubs/Modem), on the port that SysInitVal.ini names: the
    /// test writes the SMS section beside the test assembly, where SMSUtil.gCfgInfo reads it. The
    /// SMS table is the SQL Server stand-in's (started by test.sh), in a database of its own.
    /// </summary>
    [TestFixture, NonParallelizable]
    public class ModemTests
    {
        private const string Centre = "+8613800100500";
        private const string Server = "127.0.0.1,1433";
        private const string Database = "smstest";
        private string folder;
        private Process modem;

        [OneTimeSetUp]
        public void StartModem()
        {
            folder = Path.Combine(Path.GetTempPath(), "smsmodem_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string port = Path.Combine(folder, "ttyGSM0");
            string script = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../../stubs/Modem/modem.py"));
            ProcessStartInfo start = new ProcessStartInfo("python3", "\"" + script + "\" --port \"" + port + "\" --dir \"" + folder + "\"");
            start.UseShellExecute = false;
            start.RedirectStandardOutput = true;
            modem = Process.Start(start);
            modem.StandardOutput.ReadLine();
            File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SysInitVal.ini"),
                "[SMS]\r\nPortNum=" + port + "\r\nBaudRate=9600\r\nCenterNumber=" + Centre + "\r\nRetryTimeOut=100\r\nRetryCount=20\r\n" +
                "ServerName=" + Server + "\r\nDataBaseName=" + Database + "\r\nRoleName=sa\r\nRolePassword=sa\r\nSMSswitch=on\r\n");
            try
            {
                using (SqlConnection master = Open("master"))
                {
                    foreach (string sql in new[] { "drop database " + Database, "create database " + Database })
                    {
                        try { new SqlCommand(sql, master).ExecuteNonQuery(); }
                        catch (SqlException) { }
                    }
                }
            }
            catch (SqlException) { } // no SQL Server stand-in: the tests of the SMS table fail alone
        }

        private static SqlConnection Open(string database)
        {
            SqlConnection cn = new SqlConnection("Data Source=" + Server + ";uid=sa;pwd=sa;Initial Catalog=" + database);
            cn.Open();
            return cn;
        }

        /// <summary>The SMS table's rows whose text is subject: status, number, addressee, answered message, filer.</summary>
        private static DataTable Filed(string subject)
        {
            using (SqlConnection cn = Open(Database))
            {
                SqlDataAdapter da = new SqlDataAdapter("select Status, Mphone, ToName, ReplyTo, oUid from SMS where Subject = @Subject order by ID", cn);
                da.SelectCommand.Parameters.AddWithValue("@Subject", subject);
                DataTable dt = new DataTable();
                da.Fill(dt);
                return dt;
            }
        }

        private static bool WaitFor(Func<bool> done)
        {
            for (int i = 0; i < 150; i++)
            {
                if (done()) return true;
                Thread.Sleep(100);
            }
            return false;
        }

        /// <summary>Drops a message into the modem's inbox and waits until the modem has stored it.</summary>
        private void HandIn(string name, string sender, string text)
        {
            string file = Path.Combine(folder, "inbox", name);
            File.WriteAllText(file, sender + "\n" + text);
            Assert.IsTrue(WaitFor(() => !File.Exists(file)));
        }

        [OneTimeTearDown]
        public void StopModem()
        {
            modem.Kill();
            modem.WaitForExit();
            Directory.Delete(folder, true);
        }

        private string[] Sent()
        {
            string file = Path.Combine(folder, "sent.pdu");
            return File.Exists(file) ? File.ReadAllLines(file) : new string[0];
        }

        private static _mireMexSMS.SMS Connected()
        {
            _mireMexSMS.SMS sms = _mireMexSMS.SMS.Instance;
            Assert.IsTrue(_mireMexSMS.SMS.IsValidArg, _mireMexSMS.SMS.statusInfo);
            if (!_mireMexSMS.SMS.Opened)
            {
                Assert.AreEqual(-1, sms.StartConnect(), _mireMexSMS.SMS.statusInfo);
            }
            return sms;
        }

        [Test]
        public void Send_ReachesModemAsSubmitPdu_InvalidNumberIsNotSent()
        {
            _mireMexSMS.SMS sms = Connected();
            int before = Sent().Length;
            SMSInfo info = new SMSInfo();
            info.CellNumber = "13912345678,12345";
            info.SmsContent = "你好";
            sms.SmsInfo = info;
            sms.startInstantSend();

            string[] sent = Sent();
            Assert.AreEqual(before + 1, sent.Length);
            Assert.AreEqual("0891683108100005F011000B813119325476F80008AA044F60597D", sent[before]);
        }

        [Test]
        public void Scheduler_MessageHandedInAtModem_IsReadBackAndAnswered()
        {
            // A "P#" message asks for a process mail; an unknown writer makes the module answer
            // the sender that the mail could not be filed.
            int before = Sent().Length;
            File.WriteAllText(Path.Combine(folder, "inbox", "1.txt"), "+8613912345678\nP#nobody#secret#请审批#lisi#审批");
            for (int i = 0; i < 50 && File.Exists(Path.Combine(folder, "inbox", "1.txt")); i++)
            {
                Thread.Sleep(100);
            }
            SchedulerAgent.startTask();
            try
            {
                string expected = new PDUDeCoding().smsDecodedsms(Centre, "13912345678", "短信流程邮件提交信息有误,提交失败,请检查修正后重新发送!");
                for (int i = 0; i < 150 && Sent().Length == before; i++)
                {
                    Thread.Sleep(100);
                }
                Assert.AreEqual(new[] { expected }, Sent().Length > before ? new[] { Sent()[before] } : new string[0]);
            }
            finally
            {
                SchedulerAgent.stopTask();
            }
        }
    }
}
