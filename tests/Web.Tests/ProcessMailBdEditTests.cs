using System;
using System.Data.SqlClient;
using System.Text;
using System.Web;
using NUnit.Framework;
using static ZaltaTro.ClTo_P;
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
        public void SavesTheFormsFields()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long pmid = NewModel("<b>请假单</b>");
            string path = "/ProcessMail/processmail_bdedit.aspx?PMID=" + pmid;
            const string Form = "姓名 <input type=\"text\" id=\"F1\" runat=\"server\" RalveVex=\"true\" ofType=\"1\" Decription=\"请假人\" CanWrite=\"\" value=\"张三\" />";
            // 保存 as the editor sends it (its content URL-encoded): the form's fields go through ParseControl into the template's fields.
            string answer = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "butSave", "保存",
                new System.Collections.Specialized.NameValueCollection { { "EditControl1$content", HttpUtility.UrlEncode(Form) } }));
            StringAssert.Contains("opener.form1.submit()", answer);
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var c = cn;
                var form = new Cls_ProcessModelFormInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Get", PMID = pmid }.ProcessModelFormInfo(ref c);
                var fields = new Cls_ProcessModelFormControlInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Get", PMFID = Convert.ToInt32(form.Rows[0]["PMFID"]) }.ProcessModelFormControlInfo(ref c);
                Assert.AreEqual(1, fields.Rows.Count);
                Assert.AreEqual("F1", fields.Rows[0]["Name"]);
                Assert.AreEqual("张三", fields.Rows[0]["Value"]);
            }
        }

        /// <summary>A new template with a form, as 155's save.aspx and 145's upload make them; gives its number.</summary>
        static long NewModel(string form)
        {
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var c = cn;
                var add = new Cls_UpdateProcessModel { OperationUid = Data.Admin, Password = Data.Hash("admin"), Subject = "表单" + Guid.NewGuid().ToString("N").Substring(0, 6), Tag = "", Desc = "", UID = Data.Admin, PMUID = Data.Admin };
                long pmid = Convert.ToInt64(add.UpdateProcessModel(ref c).Rows[0]["PMID"]);
                byte[] content = Encoding.GetEncoding("gb2312").GetBytes(form);
                new Cls_ProcessModelFormInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Update", PMID = pmid, Description = "", Size = content.Length, Content = content }.ProcessModelFormInfo(ref c);
                return pmid;
            }
        }
    }
}
