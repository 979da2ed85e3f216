using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>343 ProcessMail/InterNetMail/ReadMail.aspx?ID=, 185's link on a subject: the mail read from the POP3 server, its attachments put in FileTemp.</summary>
    [TestFixture]
    public class ReadMailTests
    {
        [Test]
        public void TheMailIsShownWithItsAttachment()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = "u" + Guid.NewGuid().ToString("N").Substring(0, 8);
            MailSetUserTests.SetAccount(site, key);
            MailBoxTests.Receive(key, "读" + key);
            string page = Site.Text(site.Get("/ProcessMail/InterNetMail/ReadMail.aspx?ID=1"));
            StringAssert.Contains("读" + key, page);
            StringAssert.Contains("正文读" + key, page);
            var link = System.Text.RegularExpressions.Regex.Match(page, "<a href=\"\\.\\./\\.\\./(FileTemp/[0-9a-f]{32}/a\\.bin)\" target='_blank'>a\\.bin</a>");
            Assert.IsTrue(link.Success, page);
            Assert.AreEqual("\u0001\u0002\u0003", Site.Text(site.Get("/" + link.Groups[1].Value)));
        }

        [Test]
        public void AnAspxAttachmentComesBackAsSent()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = "u" + Guid.NewGuid().ToString("N").Substring(0, 8);
            MailSetUserTests.SetAccount(site, key);
            MailBoxTests.Receive(key, "读" + key, "a.aspx", "<%-- a --%>");
            var link = System.Text.RegularExpressions.Regex.Match(Site.Text(site.Get("/ProcessMail/InterNetMail/ReadMail.aspx?ID=1")), "\\.\\./\\.\\./(FileTemp/[0-9a-f]{32}/a\\.aspx)\"");
            Assert.AreEqual("<%-- a --%>", Site.Text(site.Get("/" + link.Groups[1].Value)));
        }
    }
}
