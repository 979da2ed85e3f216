using System;
using System.Collections.Specialized;
using System.IO;
using System.Text;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 288 ProcessMail/InterNetMail/NewMail.aspx: a letter filed in the user's send box (gSend&lt;uid&gt;) with its
    /// receivers and attachment, and sent through his SMTP server (the mail server stand-in: data/test/mail/&lt;name&gt;/).
    /// </summary>
    [TestFixture]
    public class NewMailTests
    {
        const string Page = "/ProcessMail/InterNetMail/NewMail.aspx";

        static string Box(string name) { return Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../../data/test/mail", name); }

        [Test]
        public void TheLetterIsFiledAndSentToEachReceiver()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = "u" + Guid.NewGuid().ToString("N").Substring(0, 8);
            MailSetUserTests.SetAccount(site, key);
            long box = Convert.ToInt64(Data.AddCategory(0, "发件箱" + key, "").Rows[0]["ID"]);
            using (Data.SysPara("gSend" + Data.Admin, box.ToString()))
            {
                var fields = new NameValueCollection { { "Mailto", key + "a@localhost," + key + "b@localhost" }, { "Subject", "问候" + key },
                    { "TxtBox", "<p>你好</p>" }, { "ImageButton1", "发送" } };
                string page = Site.Text(site.PostFile(Page, Site.Text(site.Get(Page)), "File0", "附件.txt", Encoding.UTF8.GetBytes("附件内容"), fields));
                StringAssert.Contains("邮件发送成功", page);
                StringAssert.DoesNotContain("邮件发送失败", page);
                foreach (string to in new[] { "a", "b" })
                    StringAssert.Contains(Convert.ToBase64String(Encoding.UTF8.GetBytes("附件内容")), File.ReadAllText(Directory.GetFiles(Box(key + to))[0]));
            }
        }

        [Test]
        public void WithoutASendBoxTheLetterIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            MailSetUserTests.SetAccount(site, "nobox");
            using (Data.SysPara("gSend" + Data.Admin, ""))
                StringAssert.Contains("你没有发件箱!", Site.Text(site.Get(Page)));
        }
    }
}
