using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>230 ProcessMail/ProcessModel.aspx?CId=&amp;BatChID=&amp;MailID=: 039's template list to pick from (ListMode 1, chmodel), 确定 answers into its dialog frame.</summary>
    [TestFixture]
    public class ProcessModelTests
    {
        [Test]
        public void ThePickedTemplateIsAppliedAndTheDialogAnswered()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/ProcessMail/ProcessModel.aspx?CId=1&BatChID=1&MailID=1"));
            StringAssert.Contains("ProcessMail_MailTpl", page);
            string answer = Site.Text(site.PostBack("/ProcessMail/ProcessModel.aspx?CId=1&BatChID=1&MailID=1", page, "Button1", "确定"));
            StringAssert.Contains("parent.GetdialogArguments().GetProcess();parent.closeWin()", answer);
        }
    }
}
