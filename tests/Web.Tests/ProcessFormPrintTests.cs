using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>361 ProcessMail/processform_print.aspx?MailId=, a process mail step's form (152's control, Mode.Print) to print.</summary>
    [TestFixture]
    public class ProcessFormPrintTests
    {
        [Test]
        public void AMailWithoutAFormSaysSo()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "请审批");
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "审核").Rows[0]["MailID"]);
            StringAssert.Contains("[未包含表单]", Site.Text(site.Get("/ProcessMail/processform_print.aspx?MailId=" + mailId)));
        }
    }
}
