using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>275 ProcessMail/ProcessModel_MailBiaoDan.aspx?type=edit&amp;PMid=, the frame of a template's form (249 frames it).</summary>
    [TestFixture]
    public class ProcessModelMailBiaoDanTests
    {
        [Test]
        public void FramesEachTemplatesFormAgainAfterItsDialogs()
        {
            var site = new Site();
            site.LoginAsAdmin();
            foreach (long pmid in new[] { ProcessMailBdEditTests.NewModel("<b>请假单</b>"), ProcessMailBdEditTests.NewModel("<b>报销单</b>") })
            {
                string path = "/ProcessMail/ProcessModel_MailBiaoDan.aspx?type=edit&PMid=" + pmid, page = Site.Text(site.Get(path));
                StringAssert.Contains("var PMID = " + pmid + ";", page);
                StringAssert.Contains("processmail_bdedit.aspx?PMID=&#39; + PMID", page);
                StringAssert.Contains("onclick=\"Upload()\"", page);
                // 280's 保存 (opener.form1.submit()) and the upload dialog's closing post the page back: it frames the form again.
                page = Site.Text(site.PostBack(path, page, "__EVENTTARGET", ""));
                StringAssert.Contains("src=\"ProcessFileShow.aspx?tType=SH&amp;PMID=" + pmid + "\"", page);
            }
        }
    }
}
