using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>295 ProcessMail/mailtpllist.ascx (ProcessMail_MailTplList) through its Ajax methods.</summary>
    [TestFixture]
    public class MailTplListTests
    {
        [Test]
        public void AnEmptyTypeGivesNothing()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("\"value\":\"\"", site.Ajax("ProcessMail_MailTplList,Web", "GetULHtml", "[2, 0, 0, true]"));
        }
    }
}
