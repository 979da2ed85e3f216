using System;
using System.Text.RegularExpressions;
using NUnit.Framework;
using static ZaltaTro.ClTo_U;

namespace Web.Tests
{
    /// <summary>295 ProcessMail/mailtpllist.ascx (ProcessMail_MailTplList) through its Ajax methods: a type's templates, 删除 and 修改.</summary>
    [TestFixture]
    public class MailTplListTests
    {
        const string Type = "ProcessMail_MailTplList,Web";

        [Test]
        public void ListsTheSharedTemplatesAndDeletesOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long first = Shared("收文"), second = Shared("发文");
            string list = Regex.Unescape(site.Ajax(Type, "GetULHtml", "[0, 0, 0, true]"));
            StringAssert.Contains("<li id=\"mtplli" + second + "\"", list);
            StringAssert.Contains("javascript:DelMailTpl(" + first + ")", list);
            StringAssert.Contains("ProcessModel_Edit.aspx?type=edit&pmid=" + first + "&prop=0", list);
            StringAssert.Contains("\"value\":1", site.Ajax(Type, "DelMailTpl", "[" + first + "]"));
            list = Regex.Unescape(site.Ajax(Type, "GetULHtml2", "[0, 0, 0, false]"));
            StringAssert.DoesNotContain("mtplli" + first + "\"", list);
            StringAssert.Contains("mtplli" + second + "\"", list);
            StringAssert.DoesNotContain("DelMailTpl(", list);
            // 删除 once more: the template is gone, nothing is deleted.
            StringAssert.Contains("\"value\":0", site.Ajax(Type, "DelMailTpl", "[" + first + "]"));
        }

        /// <summary>A template shared by all users (owner 0), as 249's 新建模板 makes it; gives its number.</summary>
        static long Shared(string subject)
        {
            var add = new Cls_UpdateProcessModel { OperationUid = Data.Admin, Password = Data.Hash("admin"), Subject = subject + Guid.NewGuid().ToString("N").Substring(0, 6), Tag = "", Desc = "", UID = 0, PMUID = Data.Admin };
            using (var cn = new System.Data.SqlClient.SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var c = cn;
                return Convert.ToInt64(add.UpdateProcessModel(ref c).Rows[0]["PMID"]);
            }
        }
    }
}
