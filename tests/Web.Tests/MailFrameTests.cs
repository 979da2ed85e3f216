using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>300 ProcessMail/InterNetMail/MailFrame.aspx: its frame opens the mailbox, or with Type=NewMail the letter to MailTo.</summary>
    [TestFixture]
    public class MailFrameTests
    {
        [Test]
        public void TheFrameOpensTheMailboxOrANewLetter()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("window.frames[0].window.location='MailBox.aspx'", Site.Text(site.Get("/ProcessMail/InterNetMail/MailFrame.aspx")));
            StringAssert.Contains("window.frames[0].window.location='NewMail.aspx?MailTo=a@b.c'",
                Site.Text(site.Get("/ProcessMail/InterNetMail/MailFrame.aspx?Type=NewMail&MailTo=a%40b.c")));
        }
    }
}
