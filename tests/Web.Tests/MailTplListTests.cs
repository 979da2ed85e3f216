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

        [Test]
        public void GroupedView_ListsTheGroupTemplatesUnderTheirGroups()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = Guid.NewGuid().ToString("N").Substring(0, 6);
            int a = Data.AddGroup("甲组" + key, Data.Admin), b = Data.AddGroup("乙组" + key, Data.Admin);
            long a1 = Shared("收文", a), b1 = Shared("发文", b), a2 = Shared("会签", a), shared = Shared("通知");
            string list = Regex.Unescape(site.Ajax(Type, "GetULHtml", "[6, 0, 0, false]"));
            StringAssert.Contains("title=\"甲组" + key + "\"", list);
            StringAssert.Contains("<ul class=\"inhUL\" id=\"" + a1 + "\"><li id=\"mtplli" + a1 + "\"", list);
            StringAssert.Contains("</li><li id=\"mtplli" + a2 + "\"", list);
            StringAssert.Contains("<ul class=\"inhUL\" id=\"" + b1 + "\"><li id=\"mtplli" + b1 + "\"", list);
            StringAssert.DoesNotContain("mtplli" + shared + "\"", list);
        }

        /// <summary>A template shared by all users (owner 0), or kept for user or group uid, as 249's 新建模板 makes it; gives its number.</summary>
        static long Shared(string subject, int uid = 0)
        {
            var add = new Cls_UpdateProcessModel { OperationUid = Data.Admin, Password = Data.Hash("admin"), Subject = subject + Guid.NewGuid().ToString("N").Substring(0, 6), Tag = "", Desc = "", UID = uid, PMUID = Data.Admin };
            using (var cn = new System.Data.SqlClient.SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var c = cn;
                return Convert.ToInt64(add.UpdateProcessModel(ref c).Rows[0]["PMID"]);
            }
        }
    }
}
