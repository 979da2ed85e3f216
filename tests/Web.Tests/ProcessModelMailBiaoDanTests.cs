using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>275 ProcessMail/ProcessModel_MailBiaoDan.aspx?type=edit&amp;PMid=, the frame of a template's form (249 frames it).</summary>
    [TestFixture]
    public class ProcessModelMailBiaoDanTests
    {
        [Test]
        public void FramesTheTemplatesFormAndItsEditor()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/ProcessMail/ProcessModel_MailBiaoDan.aspx?type=edit&PMid=42"));
            StringAssert.Contains("src=\"ProcessFileShow.aspx?tType=SH&amp;PMID=42\"", page);
            StringAssert.Contains("var PMID = 42;", page);
            StringAssert.Contains("processmail_bdedit.aspx?PMID=&#39; + PMID", page);
        }
    }
}
