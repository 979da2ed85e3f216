using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using _mireMexSMS;
using System.Web.Security;
using NUnit.Framework;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_S;

namespace SMS.Tests
{
    /// <summary>
    /// SMS against the modem stand-in (stubs/Modem), on the port that SysInitVal.ini names: the
    /// test writes the SMS section beside the test assembly, where SMSUtil.gCfgInfo reads it. The
    /// SMS table is the SQL Server stand-in's (started by test.sh), in a database of the run's own.
    /// </summary>
    [TestFixture, NonParallelizable]
    public class ModemTests
    {
        private const string Centre = "+8613800100500";
        private const string Server = "127.0.0.1,1433";
        private static readonly string Database = "smstest" + Guid.NewGuid().ToString("N").Substring(0, 8);
        private string folder;
        private Process modem;

        [OneTimeSetUp]
        public void CreateDatabase()
        {
            folder = Path.Combine(Path.GetTempPath(), "smsmodem_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string port = Path.Combine(folder, "ttyGSM0");
            File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SysInitVal.ini"),
                "[SMS]\r\nPortNum=" + port + "\r\nBaudRate=9600\r\nCenterNumber=" + Centre + "\r\nRetryTimeOut=100\r\nRetryCount=50\r\n" +
                "ServerName=" + Server + "\r\nDataBaseName=" + Database + "\r\nRoleName=sa\r\nRolePassword=sa\r\nSMSswitch=on\r\n");
            try
            {
                using (SqlConnection master = Open("master"))
                {
                    new SqlCommand("create database " + Database, master).ExecuteNonQuery();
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

        /// <summary>A message to 13800138000 queued for the scheduler, as the site's SMS page queues it.</summary>
        private static void Queue(string subject)
        {
            using (SqlConnection cn = Open(Database))
            {
                Cls_SMSreceive queue = new Cls_SMSreceive();
                queue.OperationUid = 10001;
                queue.Password = "21232F297A57A5A743894A0E4A801FC3";
                queue.ID = -9999;
                queue.Mphone = "13800138000";
                queue.Subject = subject;
                queue.ToName = "13800138000";
                SqlConnection conn = cn;
                queue.SMSreceive(ref conn);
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
            File.WriteAllText(file + ".part", sender + "\n" + text);
            File.Move(file + ".part", file);
            Assert.IsTrue(WaitFor(() => !File.Exists(file)));
        }

        /// <summary>
        /// A modem of each test's own, on the same port: a scheduler stopped by aborting its threads
        /// can leave the modem halfway through a command.
        /// </summary>
        [SetUp]
        public void StartModem()
        {
            string script = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../../stubs/Modem/modem.py"));
            ProcessStartInfo start = new ProcessStartInfo("python3", "\"" + script + "\" --port \"" + Path.Combine(folder, "ttyGSM0") + "\" --dir \"" + folder + "\"");
            start.UseShellExecute = false;
            start.RedirectStandardOutput = true;
            modem = Process.Start(start);
            modem.StandardOutput.ReadLine();
        }

        [TearDown]
        public void StopModem()
        {
            _mireMexSMS.SMS.Instance.Close();
            Thread.Sleep(200);
            modem.Kill();
            modem.WaitForExit();
        }

        [OneTimeTearDown]
        public void DropDatabase()
        {
            Directory.Delete(folder, true);
            try
            {
                using (SqlConnection master = Open("master"))
                {
                    new SqlCommand("drop database " + Database, master).ExecuteNonQuery();
                }
            }
            catch (SqlException) { }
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
        public void Send_ReachesModemAsSubmitPdu_AndIsFiledWithItsResult()
        {
            _mireMexSMS.SMS sms = Connected();
            int before = Sent().Length;
            SMSInfo info = new SMSInfo();
            info.CellNumber = "13912345678,12345";
            info.SmsContent = "你好";
            sms.SmsInfo = info;
            sms.UID = 10001;
            sms.PSW = "21232F297A57A5A743894A0E4A801FC3";
            sms.startInstantSend();

            string[] sent = Sent();
            Assert.AreEqual(before + 1, sent.Length, "the number that is no mobile number is not sent");
            Assert.AreEqual("0891683108100005F011000B813119325476F80008AA044F60597D", sent[before]);
            DataTable filed = Filed("你好");
            Assert.AreEqual(2, filed.Rows.Count);
            Assert.AreEqual(new object[] { (short)9, "13912345678", 10001 }, new[] { filed.Rows[0]["Status"], filed.Rows[0]["Mphone"], filed.Rows[0]["oUid"] });
            Assert.AreEqual(new object[] { (short)7, "12345" }, new[] { filed.Rows[1]["Status"], filed.Rows[1]["Mphone"] });
        }

        [Test]
        public void CenterNumber_AskedOfTheModem_IsItsDigits()
        {
            // The number that a send's PDU takes when the settings give none.
            Assert.AreEqual(Centre.TrimStart('+'), Connected().GetCenterNumber());
        }

        [Test]
        public void Scheduler_QueuedMessage_IsSentAndMarkedSent()
        {
            Queue("会议通知");
            SchedulerAgent.startTask();
            try
            {
                string expected = new PDUDeCoding().smsDecodedsms(Centre, "13800138000", "会议通知");
                Assert.IsTrue(WaitFor(() => Array.IndexOf(Sent(), expected) >= 0), "sent through the modem");
                Assert.IsTrue(WaitFor(() => Filed("会议通知").Rows[0]["Status"].Equals((short)9)), "marked sent");
            }
            finally
            {
                SchedulerAgent.stopTask();
            }
        }

        [Test]
        public void Scheduler_StartedAgainWhileConnected_SendsAQueuedMessageOnce()
        {
            Queue("再次连接");
            // As SMSForm's Connect clicked twice.
            SchedulerAgent.startTask();
            Thread.Sleep(300);
            SchedulerAgent.startTask();
            try
            {
                string expected = new PDUDeCoding().smsDecodedsms(Centre, "13800138000", "再次连接");
                Assert.IsTrue(WaitFor(() => Filed("再次连接").Rows[0]["Status"].Equals((short)9)), "marked sent");
                Thread.Sleep(2000);
                Assert.AreEqual(1, Sent().Count(x => x == expected));
            }
            finally
            {
                SchedulerAgent.stopTask();
            }
        }

        [Test]
        public void Scheduler_MessagesHandedInAtModem_AreReadBackAndFiled()
        {
            HandIn("1.txt", "+8613912345678", "T#lisi#明天 开会");
            HandIn("2.txt", "+8613912345678", "R#12#好的");
            HandIn("3.txt", "+8613912345678", "随便说说");
            SchedulerAgent.startTask();
            try
            {
                // The three come from one AT+CMGL listing, filed in no set order.
                Assert.IsTrue(WaitFor(() => Filed("明天开会").Rows.Count + Filed("好的").Rows.Count + Filed("随便说说").Rows.Count == 3), "filed");
                DataTable toName = Filed("明天开会"), answer = Filed("好的"), other = Filed("随便说说");
                Assert.AreEqual(new object[] { (short)2, "13912345678", "lisi", 0 }, toName.Rows[0].ItemArray.Take(4).ToArray());
                Assert.AreEqual(new object[] { (short)2, "13912345678", "", 12 }, answer.Rows[0].ItemArray.Take(4).ToArray());
                Assert.AreEqual(new object[] { (short)2, "13912345678", "", 0 }, other.Rows[0].ItemArray.Take(4).ToArray());
            }
            finally
            {
                SchedulerAgent.stopTask();
            }
        }

        [Test]
        public void Scheduler_ProcessMailRequestOfUnknownWriter_IsAnsweredWithFailure()
        {
            // A "P#" message asks for a process mail; an unknown writer makes the module answer
            // the sender that the mail could not be filed.
            int before = Sent().Length;
            HandIn("4.txt", "+8613912345678", "P#nobody#secret#请审批#lisi#审批");
            SchedulerAgent.startTask();
            try
            {
                string expected = new PDUDeCoding().smsDecodedsms(Centre, "13912345678", "短信流程邮件提交信息有误,提交失败,请检查修正后重新发送!");
                Assert.IsTrue(WaitFor(() => Array.IndexOf(Sent(), expected) >= before));
                // The answer is filed too; the scheduler is stopped (its threads aborted) only after that, not amid it.
                Assert.IsTrue(WaitFor(() => Filed("短信流程邮件提交信息有误,提交失败,请检查修正后重新发送!").Rows.Count == 1), "the answer is filed");
            }
            finally
            {
                SchedulerAgent.stopTask();
            }
        }

        [Test]
        public void Scheduler_ProcessMailRequest_IsFiledInTheAddresseesMail()
        {
            // "P#writer#password#subject#addressee#step": the administrator sends wangwu a mail to approve.
            string wangwuPsw = FormsAuthentication.HashPasswordForStoringInConfigFile("ww", "MD5");
            int wangwu;
            using (SqlConnection cn = Open(Database))
            {
                Cls_AddUser add = new Cls_AddUser();
                add.OperationUid = 10001;
                add.Password = "21232F297A57A5A743894A0E4A801FC3";
                add.UidMode = "0";
                add.Name = "wangwu";
                add.CName = "王五";
                add.UserPassword = wangwuPsw;
                SqlConnection conn = cn;
                wangwu = Convert.ToInt32(add.AddUser(ref conn).Rows[0]["UID"]);
            }
            HandIn("5.txt", "+8613912345678", "P#admin#admin#请审批合同#wangwu#审批");
            SchedulerAgent.startTask();
            try
            {
                string answer = new PDUDeCoding().smsDecodedsms(Centre, "13912345678", "短信流程邮件提交成功!");
                Assert.IsTrue(WaitFor(() => Array.IndexOf(Sent(), answer) >= 0), "the sender is told the mail was filed");
                Assert.IsTrue(WaitFor(() => Filed("短信流程邮件提交成功!").Rows.Count == 1), "the answer is filed");
            }
            finally
            {
                SchedulerAgent.stopTask();
            }
            using (SqlConnection cn = Open(Database))
            {
                // wangwu's mails to do, as his desktop lists them.
                Cls_GetUserProcessing todo = new Cls_GetUserProcessing();
                todo.OperationUid = wangwu;
                todo.Password = wangwuPsw;
                todo.Para = 1;
                todo.StartDate = DateTime.Now.AddDays(-1);
                todo.EndDate = DateTime.Now.AddDays(1);
                todo.ParaKeyWord = "";
                SqlConnection conn = cn;
                DataTable mails = todo.GetUserProcessing(conn);
                Assert.AreEqual(1, mails.Rows.Count);
                Assert.AreEqual(new object[] { "审批", "请审批合同" }, new[] { mails.Rows[0]["Process"], mails.Rows[0]["description"] });

                // The mail's steps: the administrator's submission, finished (2), then wangwu's, in progress (1); its body.
                Cls_GetMailTo steps = new Cls_GetMailTo();
                steps.OperationUid = wangwu;
                steps.Password = wangwuPsw;
                steps.CID = Convert.ToInt64(mails.Rows[0]["CID"]);
                steps.Batch = (short)mails.Rows[0]["Batch"];
                DataTable rows = steps.GetMailTo(ref conn);
                Assert.AreEqual(new object[] { "提交", (short)2, "审批", (short)1 },
                    new[] { rows.Rows[0]["Process"], rows.Rows[0]["ProcessState"], rows.Rows[1]["Process"], rows.Rows[1]["ProcessState"] });
                Cls_GetFileContent body = new Cls_GetFileContent();
                body.OperationUid = wangwu;
                body.Password = wangwuPsw;
                body.CID = steps.CID;
                body.TableName = "Files";
                byte[] content = (byte[])body.GetFileContent(cn).Rows[0]["ConTent"];
                Assert.AreEqual("请审批合同", System.Text.Encoding.GetEncoding("gb2312").GetString(content));
            }
        }
    }
}
