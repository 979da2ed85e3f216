using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>206 File/BatchUpdate.aspx, the file lists' 批量修改 dialog: a field of the checked entries changed at once.</summary>
    [TestFixture]
    public class BatchUpdateTests
    {
        [Test]
        public void SetsTheSecretLevelOfTheCheckedEntries()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "批量", "").Rows[0]["ID"]);
            long a = Data.AddFile(folder, "甲"), b = Data.AddFile(folder, "乙");
            // 131's link, ../file/BatchUpdate.aspx, in its letter case.
            string page = Site.Text(site.Get("/file/BatchUpdate.aspx?0.5"));
            StringAssert.Contains("<option value=\"机密\">机密</option>", page);
            string answer = Post(site, page, "MjID", "", "机密", a + "," + b);
            StringAssert.Contains("window.dialogArguments.document.forms[0].submit();", answer);
            Assert.AreEqual(3, Convert.ToInt32(Data.Entry(a)["MjID"]));
            Assert.AreEqual(3, Convert.ToInt32(Data.Entry(b)["MjID"]));
        }

        [Test]
        public void AnEmptyNewTextIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long a = Data.AddFile(Convert.ToInt64(Data.AddCategory(0, "批量", "").Rows[0]["ID"]), "原题名");
            string page = Site.Text(site.Get("/File/BatchUpdate.aspx"));
            StringAssert.StartsWith("<script>alert('修改内容不能为空!');</script>", Post(site, page, "Subject", "", "", a.ToString()));
            Assert.AreEqual("原题名", Data.Entry(a)["Subject"]);
        }

        static string Post(Site site, string page, string column, string oldText, string newText, string ids)
        {
            var fields = new NameValueCollection { { "RadioGroup", column }, { "OldText", oldText }, { "NewText", newText }, { "CKBs", ids }, { "RemoveOrOver", "OverText" } };
            return Site.Text(site.PostBack("/File/BatchUpdate.aspx", page, "SubMit", "确定", fields));
        }
    }
}
