using System;
using System.Data.SqlClient;
using NUnit.Framework;
using static ZaltaTro.ClTo_U;

namespace Web.Tests
{
    /// <summary>039 ProcessMail/ProcessModel_MailTpl.ascx (ProcessMail_MailTpl), the list of process-mail templates through its Ajax methods.</summary>
    [TestFixture]
    public class ProcessModelMailTplTests
    {
        const string Type = "ProcessMail_MailTpl,Web";

        [Test]
        public void ListsTheTemplatesByTheirUsersAndDeletesOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long shared = Save("公文" + name, 0), own = Save("请假" + name, Data.Admin);
            string list = site.Ajax(Type, "GetTableList", "[0]");
            StringAssert.IsMatch("公共模板.*javascript:ClickSubject\\(" + shared + "\\).*公文" + name + ".*共享.*个人模板.*请假" + name, list);
            StringAssert.Contains("ProcessModel_Edit.aspx?type=edit&pmid=" + own, list);
            list = site.Ajax(Type, "DelMailTpl", "[" + own + ", 1]");
            StringAssert.DoesNotContain("请假" + name, list);
            StringAssert.Contains("公文" + name, list);
        }

        [Test]
        public void AnUnknownModeIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("传入的参数不正确!", site.Ajax(Type, "GetTableList", "[3]"));
        }

        /// <summary>A new template (owner uid: 0 shared), as the template dialog (155 save.aspx, type=add) stores it; gives its PMID.</summary>
        static long Save(string subject, int uid)
        {
            var save = new Cls_UpdateProcessModel { OperationUid = Data.Admin, Password = Data.Hash("admin"), PMID = 0, Subject = subject, Tag = "", UID = uid, PMUID = Data.Admin, Desc = "" };
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            using (cn)
            {
                cn.Open();
                return Convert.ToInt64(save.UpdateProcessModel(ref cn).Rows[0]["PMID"]);
            }
        }
    }
}
