using System;
using System.Data.SqlClient;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;
using static ZaltaTro.ClTo_P;
using static ZaltaTro.ClTo_S;
using static ZaltaTro.ClTo_U;

namespace Web.Tests
{
    /// <summary>280 ProcessMail/processmail_bdedit.aspx?PMID=, a template's form in the HTML editor, opened by 275's 编辑表单.</summary>
    [TestFixture]
    public class ProcessMailBdEditTests
    {
        [Test]
        public void ShowsTheTemplatesFormInTheEditor()
        {
            var site = new Site();
            site.LoginAsAdmin();
            foreach (string form in new[] { "<b>请假单</b>", "<b>报销单</b>" })
            {
                long pmid = NewModel(form);
                string page = Site.Text(site.Get("/ProcessMail/processmail_bdedit.aspx?PMID=" + pmid));
                StringAssert.Contains(">" + HttpUtility.HtmlEncode(form) + "</textarea>", page);
                StringAssert.Contains("onchange=\"javascript:dropFieldChange()\"", page);
            }
        }

        [Test]
        public void SavesTheFormsFieldsAndTheStepsTheyShow()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long pmid = NewModel("<b>请假单</b>", "批示");
            string path = "/ProcessMail/processmail_bdedit.aspx?PMID=" + pmid, page = Site.Text(site.Get(path));
            // The template's step to pick (its PMMID), and a field of each kind as the page's dropFieldChange places them.
            string pmmid = Regex.Match(page, "<option[^>]*value=\"(\\d+)\">\\d+-[^<]*\\(批示\\)<").Groups[1].Value;
            Assert.IsNotEmpty(pmmid, page);
            string form = "姓名 <input type=\"text\" id=\"F1\" runat=\"server\" RalveVex=\"true\" ofType=\"1\" Decription=\"请假人\" CanWrite=\"\" value=\"张三\" />" +
                          "<input type=\"text\" id=\"F2\" runat=\"server\" RalveVex=\"true\" Decription=\"#Author-责任者\" ofType=\"20\" CanWrite=\"Author\" value=\"#Author-责任者\" />" +
                          "<textarea id=\"F3\" runat=\"server\" RalveVex=\"true\" Decription=\"#批示\" ofType=\"9\" PMMID=\"" + pmmid + "\"></textarea>";
            // 保存 as the editor sends it (its content URL-encoded): the form's fields go through ParseControl into the template's fields.
            string answer = Site.Text(site.PostBack(path, page, "butSave", "保存", new System.Collections.Specialized.NameValueCollection { { "EditControl1$content", HttpUtility.UrlEncode(form) } }));
            StringAssert.Contains("opener.form1.submit()", answer);
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var c = cn;
                var saved = new Cls_ProcessModelFormInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Get", PMID = pmid }.ProcessModelFormInfo(ref c);
                var fields = new Cls_ProcessModelFormControlInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Get", PMFID = Convert.ToInt32(saved.Rows[0]["PMFID"]) }.ProcessModelFormControlInfo(ref c);
                Assert.AreEqual(3, fields.Rows.Count);
                Assert.AreEqual("F1=张三 F2:Author F3:", fields.Rows[0]["Name"] + "=" + fields.Rows[0]["Value"] + " " + fields.Rows[1]["Name"] + ":" + fields.Rows[1]["CanWrite"] + " " + fields.Rows[2]["Name"] + ":" + fields.Rows[2]["CanWrite"]);
                // The opinion field shows the step picked.
                Assert.AreEqual(pmmid, Convert.ToString(new SqlCommand("select PMMID from ProcessMcD where PMFcID = " + fields.Rows[2]["PMFcID"], cn).ExecuteScalar()));
            }
        }

        /// <summary>
        /// A new template with a form, as 155's save.aspx and 145's upload make them, with a step of that process when
        /// one is named (saved from a mail's step, 249's 存为模板); gives its number.
        /// </summary>
        internal static long NewModel(string form, string process = null)
        {
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var c = cn;
                string subject = "表单" + Guid.NewGuid().ToString("N").Substring(0, 6);
                long pmid = process == null
                    ? Convert.ToInt64(new Cls_UpdateProcessModel { OperationUid = Data.Admin, Password = Data.Hash("admin"), Subject = subject, Tag = "", Desc = "", UID = Data.Admin, PMUID = Data.Admin }.UpdateProcessModel(ref c).Rows[0]["PMID"])
                    : Convert.ToInt64(new Cls_SaveToProcessModel { OperationUid = Data.Admin, Password = Data.Hash("admin"), MailID = Convert.ToInt64(Data.AddMailTo(Data.AddFile(0, subject), Data.Admin, process).Rows[0]["MailID"]), Subject = subject, Tag = "", Desc = "", UID = Data.Admin, PMUID = Data.Admin }.SaveToProcessModel(ref c).Rows[0]["PMID"]);
                byte[] content = Encoding.GetEncoding("gb2312").GetBytes(form);
                new Cls_ProcessModelFormInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Update", PMID = pmid, Description = "", Size = content.Length, Content = content }.ProcessModelFormInfo(ref c);
                return pmid;
            }
        }
    }
}
