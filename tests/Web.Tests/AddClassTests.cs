using System;
using System.Collections.Specialized;
using System.Data;
using System.Data.SqlClient;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 013 TWInfoManagement/AddClass.aspx: a category made under the TW root of the query's Type (CID=0), shown,
    /// renamed and deleted.
    /// </summary>
    [TestFixture]
    public class AddClassTests
    {
        [Test]
        public void AddsShowsRenamesAndDeletesACategory()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long root = Convert.ToInt64(Data.AddCategory(0, "图书库", "").Rows[0]["ID"]);
            string page = "/TWInfoManagement/AddClass.aspx?CID=0&Type=ts&kind=0";
            using (Data.SysPara("mireMexTWInfoTid", root.ToString()))
                StringAssert.Contains("pageClose()", Site.Text(site.PostBack(page, Site.Text(site.Get(page)), "Button1", "新建",
                    new NameValueCollection { { "txt_subject", "小说" } })));
            var made = Children(root);
            Assert.AreEqual(1, made.Rows.Count);
            Assert.AreEqual("小说", made.Rows[0]["Subject"]);
            string show = "/TWInfoManagement/AddClass.aspx?action=show&CID=" + made.Rows[0]["ID"];
            string shown = Site.Text(site.Get(show));
            StringAssert.Contains("value=\"小说\"", shown);
            StringAssert.Contains("updFinish()", Site.Text(site.PostBack(show, shown, "Button2", "保存", new NameValueCollection { { "txt_subject", "散文" } })));
            StringAssert.Contains("value=\"散文\"", Site.Text(site.Get(show)));
            StringAssert.Contains("delFinish()", Site.Text(site.PostBack(show, Site.Text(site.Get(show)), "Button3", "删除")));
            Assert.AreEqual(0, Children(root).Rows.Count);
        }

        [Test]
        public void TheTagEnteredIsKept()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long root = Convert.ToInt64(Data.AddCategory(0, "图书库", "").Rows[0]["ID"]);
            string page = "/TWInfoManagement/AddClass.aspx?CID=0&Type=ts&kind=0";
            using (Data.SysPara("mireMexTWInfoTid", root.ToString()))
                site.PostBack(page, Site.Text(site.Get(page)), "Button1", "新建", new NameValueCollection { { "txt_subject", "小说" }, { "txt_tag", "文学" } }).Close();
            Assert.AreEqual("文学", FileEditTests.Sql("select Tag from Catalog where PID = " + root));
        }

        static DataTable Children(long id)
        {
            var t = new DataTable();
            using (var a = new SqlDataAdapter("select ID, Subject from Catalog where PID = " + id, "Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
                a.Fill(t);
            return t;
        }
    }
}
