using System;
using System.Net;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>320 ProcessMail/MailStart.aspx?type=NewMail&amp;CID= (the cards' 发送, 120's list; 193's 转发 with type=zf&amp;OldMail=): a process mail started from a file, then opened.</summary>
    [TestFixture]
    public class MailStartTests
    {
        [Test]
        public void AFileStartsAMailThatOpens()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "请批示");
            var answer = site.Get("/ProcessMail/MailStart.aspx?type=NewMail&CID=" + file);
            Assert.AreEqual(HttpStatusCode.Found, answer.StatusCode, Site.Text(answer));
            string view = Site.Follow("/ProcessMail/MailStart.aspx", answer);
            StringAssert.StartsWith("/ProcessMail/MailView_new.aspx?Cid=" + file + "&BatChID=", view);
            string page = Site.Text(site.Get(view));
            StringAssert.Contains("提交：启动流程", page);
            // Its attachments' frame (171): the file, which has no document, is the mail's body (attachment 1).
            string frame = System.Web.HttpUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Match(page, "src=\"(MailExt.aspx[^\"]*)\"").Groups[1].Value);
            StringAssert.Contains("<span id=\"Subject\" style=\"font-weight:bold;\">请批示</span>", Site.Text(site.Get("/ProcessMail/" + frame)));
        }

        [Test]
        public void AForwardWithoutItsMailShowsTheFileAndSaysSo()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "待转发");
            string page = Site.Text(site.Get("/ProcessMail/MailStart.aspx?type=zf&OldMail=&CID=" + file));
            StringAssert.Contains("alert('建立邮件失败!", page);
            StringAssert.Contains("<span id=\"Subject\">待转发</span>", page);
        }
    }
}
