using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 193 ProcessMail/mailview.aspx, which the desktop's pending mails (258) and the mail start open as
    /// ProcessMail/MailView_new.aspx?CID=&amp;BatChID=&amp;MailID=&amp;Sequence=: a step of a process mail, handled when it is in progress.
    /// </summary>
    [TestFixture]
    public class MailViewTests
    {
        static string Path(long mail, long mailId) { return "/ProcessMail/MailView_new.aspx?CID=" + mail + "&BatChID=1&MailID=" + mailId + "&Sequence=1"; }

        [Test]
        public void TheWritersStepIsSubmittedWithItsUrgency()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "请审批");
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "提交").Rows[0]["MailID"]);
            Data.SetProcessState(mail, mailId, 1);
            Data.AddMailAttach(mail, "正文", System.Text.Encoding.UTF8.GetBytes("正文"));
            string page = Site.Text(site.Get(Path(mail, mailId)));
            StringAssert.Contains("src=\"MailExt.aspx?Cid=" + mail + "&amp;BatChID=1&amp;Sequence=1&amp;MailId=" + mailId + "\"", page);
            string answer = Site.Text(site.PostBack(Path(mail, mailId), page, "__EVENTTARGET", "SubMit",
                new NameValueCollection { { "__EVENTARGUMENT", "Click" }, { "EditControl1$content", "%E5%90%8C%E6%84%8F" }, { "MailEmy", "急件" } }));
            StringAssert.EndsWith("window.close();</script>", answer);
            StringAssert.DoesNotContain("id=\"MailEmy\"", Site.Text(site.Get(Path(mail, mailId))), "the urgency is asked once");
            StringAssert.Contains("<span id=\"MailEmy\">急件</span>", Site.Text(site.Get("/ProcessMail/MailExt.aspx?Cid=" + mail + "&BatChID=1&Sequence=1&MailId=" + mailId)));
        }

        [Test]
        public void AStepNotInProgressIsOnlyShown()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "请审批");
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "审批").Rows[0]["MailID"]);
            string page = Site.Text(site.Get(Path(mail, mailId)));
            StringAssert.Contains("收件人，审批</span>", page);
            StringAssert.DoesNotContain("id=\"SubMit\"", page);
        }
    }
}
