using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>321 ProcessMail/MailToList.aspx?CID=&amp;BatChID=&amp;MailId=: a process mail's steps, receivers and opinions (its Ajax method GetMaito), a receiver deleted (DelMailTo).</summary>
    [TestFixture]
    public class MailToListTests
    {
        [Test]
        public void TheStepsListTheirReceivers()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "流程列表");
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "审批").Rows[0]["MailID"]);
            string page = Site.Text(site.Get("/ProcessMail/MailToList.aspx?CID=" + mail + "&BatChID=1&Sequence=1&MailId=" + mailId));
            StringAssert.Contains("MailToList_more.aspx?CID=" + mail, page);
            string list = Regex.Unescape(site.Ajax("ProcessMail_MailToList,Web", "GetMaito", "[" + mail + ",1," + mailId + "]"));
            StringAssert.Contains("【流程:1】", list);
            StringAssert.Contains("【审批】", list);
            StringAssert.Contains("【尚未添加批注】", list);
        }

        [Test]
        public void AReceiverIsDeletedByAStepThatMayEditTheProcessOnly()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string state = "改人" + DateTime.Now.Ticks;
            FileEditTests.Sql("insert into State (ID, StateName, PSR) values ((select max(ID) + 1 from State), '" + state + "', 1)");
            try
            {
                long mail = Data.AddFile(0, "删除处理人");
                long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, state).Rows[0]["MailID"]);
                long other = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "阅办", 2).Rows[0]["MailID"]);
                FileEditTests.Sql("update MailTo set MailType = 10 where MailID = " + other);
                StringAssert.Contains("DelmailTo(2," + other + ")", Regex.Unescape(site.Ajax("ProcessMail_MailToList,Web", "GetMaito", "[" + mail + ",1," + mailId + "]")));
                var user = new Site();
                Data.Register("pw", out string login);
                user.Login(login, "pw");
                user.Ajax("ProcessMail_MailToList,Web", "DelMailTo", "[" + mail + ",1,2," + other + "]");
                Assert.AreEqual(1, Data.Steps(mail, 1).Select("Sequence=2").Length);
                site.Ajax("ProcessMail_MailToList,Web", "DelMailTo", "[" + mail + ",1,2," + other + "]");
                Assert.AreEqual(0, Data.Steps(mail, 1).Select("Sequence=2").Length);
            }
            finally { FileEditTests.Sql("delete from State where StateName = '" + state + "'"); }
        }

        [Test]
        public void StoppingTheProcessStopsTheStepAfterAStepOfTwoReceivers()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "终止流程");
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "提交").Rows[0]["MailID"]);
            Data.SetProcessState(mail, mailId, 2);
            Data.SetProcessState(mail, Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "审批").Rows[0]["MailID"]), 2);
            Data.AddMailTo(mail, Data.Admin, "阅办", 2);
            string path = "/ProcessMail/MailToList.aspx?CID=" + mail + "&BatChID=1&Sequence=1&MailId=" + mailId;
            StringAssert.Contains("alert('流程成功终止!')", Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "StopProcess")));
            Assert.AreEqual(4, Convert.ToInt32(Data.Steps(mail, 1).Select("Sequence=2")[0]["ProcessState"]));
        }
    }
}
