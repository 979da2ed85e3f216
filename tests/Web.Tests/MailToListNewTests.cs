using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>333 ProcessMail/mailtolist_new.aspx: 331's HTML editor for a new mail list, without copy, cut, paste and mode buttons.</summary>
    [TestFixture]
    public class MailToListNewTests
    {
        [Test]
        public void TheEditorComesWithoutClipboardButtons()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/ProcessMail/mailtolist_new.aspx"));
            StringAssert.Contains("EditControl1$content", page);
            StringAssert.DoesNotContain("'paste'", page.ToLower());
        }
    }
}
