using System;
using System.Collections.Specialized;
using System.Data;
using System.Data.SqlClient;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 063 TWInfoManagement/Recount/saveexcel.aspx: the folders under the TW root mireMexTWInfoRid to pick, a table
    /// kept as an .xls entry of one (Ajax SaveFile) and sent back as Excel (导出Excel).
    /// </summary>
    [TestFixture]
    public class SaveExcelTests
    {
        [Test]
        public void KeepsTheTableInAFolderAndExportsIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long root = Convert.ToInt64(Data.AddCategory(0, "定版件", "").Rows[0]["ID"]);
            long folder = Convert.ToInt64(Data.AddCategory(root, "年报", "").Rows[0]["ID"]);
            string page = "/TWInfoManagement/Recount/saveexcel.aspx", text;
            using (Data.SysPara("mireMexTWInfoRid", root.ToString()))
            {
                text = Site.Text(site.Get(page));
                StringAssert.Contains("<option value=\"" + folder + "\">├年报</option>", text);
                StringAssert.Contains("True", site.Ajax("TWInfoManagement_Recount_SaveExcel,Web", "SaveFile", "[\"统计表\",\"<table><tr><td>1</td></tr></table>\"," + folder + "]"));
                var export = site.PostBack(page, text, "Button1", "导出Excel", new NameValueCollection { { "TextArea1", "<table><tr><td>2</td></tr></table>" }, { "Select1", root.ToString() } });
                StringAssert.StartsWith("application/vnd.ms-excel", export.ContentType);
                StringAssert.Contains("<td>2</td>", Site.Text(export));
            }
            var kept = new DataTable();
            using (var a = new SqlDataAdapter("select Subject, Suffix from Catalog where PID = " + folder, "Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
                a.Fill(kept);
            Assert.AreEqual(1, kept.Rows.Count);
            Assert.AreEqual("统计表", kept.Rows[0]["Subject"]);
            Assert.AreEqual(".xls", kept.Rows[0]["Suffix"]);
        }

        [Test]
        public void TheExportHoldsTheTableAlone()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long root = Convert.ToInt64(Data.AddCategory(0, "导出", "").Rows[0]["ID"]);
            string page = "/TWInfoManagement/Recount/saveexcel.aspx";
            using (Data.SysPara("mireMexTWInfoRid", root.ToString()))
                Assert.AreEqual("<table><tr><td>3</td></tr></table>", Site.Text(site.PostBack(page, Site.Text(site.Get(page)), "Button1", "导出Excel",
                    new NameValueCollection { { "TextArea1", "<table><tr><td>3</td></tr></table>" }, { "Select1", root.ToString() } })));
        }
    }
}
