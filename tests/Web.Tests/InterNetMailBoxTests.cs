using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 170 ProcessMail/InterNetMailBox.aspx, the older all-in-one Internet mailbox: its start script clicks 收件箱 (the
    /// account's mails from the POP3 server), a subject opens the page with MID (the mail's UID) and 查看 shows it;
    /// 复制 with nothing ticked alerts.
    /// </summary>
    [TestFixture]
    public class InterNetMailBoxTests
    {
        const string Page = "/ProcessMail/InterNetMailBox.aspx";

        [Test]
        public void TheMailsAreListedAndOneIsRead()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = "u" + Guid.NewGuid().ToString("N").Substring(0, 8);
            MailSetUserTests.SetAccount(site, key);
            MailBoxTests.Receive(key, "甲" + key);
            MailBoxTests.Receive(key, "乙" + key);
            string page = Site.Text(site.Get(Page));
            StringAssert.Contains("setTimeout('ClickSubtim()',0)", page);
            string list = Site.Text(site.PostBack(Page, page, "__EVENTTARGET", "LinkButtonSubtim"));
            StringAssert.Contains("共有邮件<font color='#990000'>2</font>封", list);
            string mid = Regex.Match(list, "InterNetMailBox.aspx\\?MID=([^']*)' target='_blank'>乙" + key).Groups[1].Value;
            string view = Page + "?MID=" + mid;
            string read = Site.Text(site.PostBack(view, Site.Text(site.Get(view)), "__EVENTTARGET", "LinkButtonViewMail"));
            StringAssert.Contains("正文乙" + key, read);
            StringAssert.Contains("你没有选中文件!", Site.Text(site.PostBack(Page, list, "LinkButtonCopy", "复制")));
        }

        [Test]
        public void TheTickedMailIsDeletedAfterAnotherClientRemovedOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = "u" + Guid.NewGuid().ToString("N").Substring(0, 8);
            MailSetUserTests.SetAccount(site, key);
            foreach (string s in new[] { "甲", "乙", "丙" }) MailBoxTests.Receive(key, s + key);
            string list = Site.Text(site.PostBack(Page, Site.Text(site.Get(Page)), "__EVENTTARGET", "LinkButtonSubtim"));
            string mid = Regex.Match(list, "MID=([^']*)' target='_blank'>乙" + key).Groups[1].Value;
            using (var pop = new System.Net.Sockets.TcpClient("127.0.0.1", 110))
            using (var r = new System.IO.StreamReader(pop.GetStream()))
            {
                var w = new System.IO.StreamWriter(pop.GetStream()) { AutoFlush = true };
                w.Write("USER " + key + "\r\nPASS x\r\nDELE 1\r\nQUIT\r\n");
                while (!r.ReadLine().Contains("Bye")) { }
            }
            string after = Site.Text(site.PostBack(Page, list, "__EVENTTARGET", "LinkButtonDele", new NameValueCollection { { "checkbox", Uri.UnescapeDataString(mid) } }));
            StringAssert.Contains("1个文件删除成功!", after);
            StringAssert.Contains(">丙" + key + "</a>", after);
            StringAssert.DoesNotContain(">乙" + key + "</a>", after);
        }
    }
}
