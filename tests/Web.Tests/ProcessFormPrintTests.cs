using System;
using System.Data.SqlClient;
using System.Text;
using NUnit.Framework;
using static ZaltaTro.ClTo_M;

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
            StringAssert.Contains("<div id=\"ProcessForm1_PageControl\"><br>[未包含表单]<br></div>", Site.Text(site.Get("/ProcessMail/processform_print.aspx?MailId=" + mailId)));
        }

        [Test]
        public void AMailsFormIsPrintedWithItsValuesToRead()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "请假");
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "审核").Rows[0]["MailID"]);
            Data.SetProcessState(mail, mailId, 1);
            // The mail's form and its field, as 280's 保存 stores them.
            byte[] form = Encoding.GetEncoding("gb2312").GetBytes("姓名 <input type=\"text\" id=\"F1\" runat=\"server\" ofType=\"1\" style=\"width:80px\" />");
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var c = cn;
                var info = new Cls_MailFormInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Update", CID = mail, MailID = mailId, Description = "", Size = form.Length, Content = form };
                long fid = Convert.ToInt64(info.MailFormInfo(ref c).Rows[0]["MailFID"]);
                new Cls_MailFormControlInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Update", MailFID = fid, CID = mail, Sequence = 1, Name = "F1", OfType = 1,
                                              SubItems = "", Value = "张三", CanWrite = "审核", Description = "请假人" }.MailFormControlInfo(ref c);
            }
            string page = Site.Text(site.Get("/ProcessMail/processform_print.aspx?MailId=" + mailId));
            StringAssert.Contains("姓名 <span ofType=\"99\" class=\"divCon\" title=\"请假人\" style=\"width:80px;Text-align:left;\">张三</span>", page);
            StringAssert.DoesNotContain("<input type=\"text\"", page);
        }
    }
}
