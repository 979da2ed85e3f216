using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>170's 返回, ProcessMail/mireMexMailBox.aspx?sv=&amp;db=: the user's process mails waiting for him, each opened by MailView_new.aspx.</summary>
    [TestFixture]
    public class MireMexMailBoxTests
    {
        [Test]
        public void ListsTheMailsWaitingAndOpensOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "待办" + Guid.NewGuid().ToString("N").Substring(0, 6));
            long[] step = MailViewRptTests.Started(site, mail, "审批", "请审批");
            string back = Regex.Match(Site.Text(site.Get("/ProcessMail/InterNetMailBox.aspx")), "id=\"HyperLinkReturn\" href=\"([^\"]*)\"").Groups[1].Value;
            StringAssert.StartsWith("mireMexMailBox.aspx?sv=", back);
            string box = Site.Text(site.Get("/ProcessMail/" + back.Replace("&amp;", "&")));
            string open = "MailView_new.aspx?CID=" + mail + "&BatChID=" + step[0] + "&MailID=" + step[1] + "&Sequence=2";
            StringAssert.Contains("<td>审批</td><td><a href='" + open + "'", box);
            StringAssert.Contains("流程邮件处理单", Site.Text(site.Get("/ProcessMail/" + open)));
        }

        [Test]
        public void TheTopBarsMailOfficeIsTheBox()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "邮局" + Guid.NewGuid().ToString("N").Substring(0, 6));
            MailViewRptTests.Started(site, mail, "审批", "请审批");
            StringAssert.Contains("PMail_mireMex: \"../ProcessMail/MailBox.aspx?CkId=1&\"", Site.Text(site.Get("/MisFrame/Top.aspx")));
            string box = Site.Text(site.Get("/ProcessMail/MailBox.aspx?CkId=1&SV=127.0.0.1%2c1433&DB=quatatix"));
            StringAssert.Contains("<title>流程邮局</title>", box);
            StringAssert.Contains("MailView_new.aspx?CID=" + mail + "&", box);
        }
    }
}
