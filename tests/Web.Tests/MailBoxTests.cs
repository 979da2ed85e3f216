using System;
using System.Collections.Specialized;
using System.Net.Mail;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 185 ProcessMail/InterNetMail/MailBox.aspx (300's frame): the account's mails from its POP3 server (the mail server
    /// stand-in), new ones marked; ticked ones copied into the user's inbox (g&lt;uid&gt;); nothing ticked: an alert.
    /// </summary>
    [TestFixture]
    public class MailBoxTests
    {
        const string Page = "/ProcessMail/InterNetMail/MailBox.aspx";

        /// <summary>A letter from outside to box <paramref name="name"/>, with an attachment, through the SMTP server.</summary>
        public static void Receive(string name, string subject, string file = "a.bin", string text = "\u0001\u0002\u0003")
        {
            var m = new MailMessage("someone@example.test", name + "@localhost", subject, "正文" + subject);
            m.Attachments.Add(new Attachment(new System.IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(text)), file));
            using (var smtp = new SmtpClient("127.0.0.1", 25)) smtp.Send(m);
        }

        [Test]
        public void TheMailsAreListedAndCopiedToTheInbox()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = "u" + Guid.NewGuid().ToString("N").Substring(0, 8);
            MailSetUserTests.SetAccount(site, key);
            Receive(key, "一" + key);
            Receive(key, "二" + key);
            string page = Site.Text(site.Get(Page));
            StringAssert.Contains("一" + key, page);
            StringAssert.Contains("二" + key, page);
            StringAssert.Contains("共有邮件<font color='#990000'>2</font>封", page);
            long inbox = Convert.ToInt64(Data.AddCategory(0, "收件箱" + key, "").Rows[0]["ID"]);
            using (Data.SysPara("g" + Data.Admin, inbox.ToString()))
            {
                var copy = new NameValueCollection { { "checkbox", "1" } };
                StringAssert.Contains("1个文件成功复制!", Site.Text(site.PostBack(Page, page, "__EVENTTARGET", "Copy", copy)));
                StringAssert.Contains("你没有选中文件!", Site.Text(site.PostBack(Page, page, "__EVENTTARGET", "Copy")));
            }
        }
    }
}
