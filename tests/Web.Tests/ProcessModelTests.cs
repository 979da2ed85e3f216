using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using System.Text;
using System.Text.RegularExpressions;
using NUnit.Framework;
using static ZaltaTro.ClTo_M;
using static ZaltaTro.ClTo_P;

namespace Web.Tests
{
    /// <summary>230 ProcessMail/ProcessModel.aspx?CId=&amp;BatChID=&amp;MailID=: 039's template list to pick from (ListMode 1, chmodel), 确定 applies its form to the mail and answers into its dialog frame.</summary>
    [TestFixture]
    public class ProcessModelTests
    {
        [Test]
        public void ThePickedTemplatesFormBecomesTheMailsForm()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long pmid = ProcessMailBdEditTests.NewModel("<b>请假单</b>");
            using (var cn = Open())
            {
                var c = cn;
                var form = new Cls_ProcessModelFormInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Get", PMID = pmid }.ProcessModelFormInfo(ref c);
                new Cls_ProcessModelFormControlInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Update", PMFID = Convert.ToInt64(form.Rows[0]["PMFID"]), Sequence = 1, Name = "F1", OfType = 0, SubItems = "", Value = "张三", CanWrite = "审核", Description = "请假人" }.ProcessModelFormControlInfo(ref c);
            }
            long file = Data.AddFile(0, "请假");
            var step = Regex.Match(Site.Follow("/ProcessMail/MailStart.aspx", site.Get("/ProcessMail/MailStart.aspx?type=NewMail&CID=" + file)), @"BatChID=(\d+).*MailID=(\d+)", RegexOptions.IgnoreCase);
            string path = "/ProcessMail/ProcessModel.aspx?CId=" + file + "&BatChID=" + step.Groups[1].Value + "&MailID=" + step.Groups[2].Value;
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("ProcessMail_MailTpl.GetTableList(MailTplMode)", page);
            // 确定 with no template picked: the dialog is answered, the mail gets no form.
            StringAssert.Contains("parent.GetdialogArguments().GetProcess();parent.closeWin()", Site.Text(site.PostBack(path, page, "Button1", "确定")));
            Assert.AreEqual(0, MailForm(file, out _).Rows.Count);
            site.PostBack(path, page, "Button1", "确定", new NameValueCollection { { "PMid", pmid.ToString() } }).Close();
            var mailForm = MailForm(file, out var fields);
            Assert.AreEqual("<b>请假单</b>", Encoding.GetEncoding("gb2312").GetString((byte[])mailForm.Rows[0]["Content"]));
            Assert.AreEqual(1, fields.Rows.Count);
            Assert.AreEqual("F1|审核|请假人|", fields.Rows[0]["Name"] + "|" + fields.Rows[0]["CanWrite"] + "|" + fields.Rows[0]["Description"] + "|" + fields.Rows[0]["Value"]);
        }

        static SqlConnection Open()
        {
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            return cn;
        }

        /// <summary>Mail <paramref name="file"/>'s form, as 152's ProcessForm reads it (GetC), and its fields.</summary>
        static System.Data.DataTable MailForm(long file, out System.Data.DataTable fields)
        {
            using (var cn = Open())
            {
                var c = cn;
                var form = new Cls_MailFormInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "GetC", CID = file }.MailFormInfo(ref c);
                fields = form.Rows.Count == 0 ? null : new Cls_MailFormControlInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Get", MailFID = Convert.ToInt64(form.Rows[0]["MailFID"]) }.MailFormControlInfo(ref c);
                return form;
            }
        }
    }
}
