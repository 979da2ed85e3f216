using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 031 TWInfoManagement/investment.aspx?CID= (an enterprise's investments, Ajax DTTzInfo) and 032
    /// investmentOpr.aspx in its frame: two investments added (Seq 1, 2), one changed, one deleted.
    /// </summary>
    [TestFixture]
    public class InvestmentTests
    {
        [Test]
        public void AddsChangesAndDeletesInvestments()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Data.AddFile(System.Convert.ToInt64(Data.AddCategory(0, "单位库", "").Rows[0]["ID"]), "一厂");
            StringAssert.Contains("id=\"span_opr\"", Site.Text(site.Get("/TWInfoManagement/investment.aspx?CID=" + cid)));
            string add = "/TWInfoManagement/investmentOpr.aspx?CID=" + cid + "&action=add";
            foreach (string item in new[] { "厂房", "设备" })
                StringAssert.Contains("parent.refreshPgee()", Site.Text(site.PostBack(add, Site.Text(site.Get(add)), "Button1", "新增", new NameValueCollection
                {
                    { "txt_TzXM", item }, { "txt_TzDate", "2020-01-02" }, { "sel_TzDW", "万元" },
                    { "txt_TzJe1", "5" }, { "txt_TzJe2", "0" }, { "txt_TzJe3", "0" }, { "txt_TzJe4", "0" },
                })));
            string list = site.Ajax("TWInfoManagement_investment,WebCs", "DTTzInfo", "[" + cid + "]");
            StringAssert.IsMatch("\"Seq\":1,.*\"TzXM\":\"厂房\".*\"Seq\":2,.*\"TzXM\":\"设备\"", list);
            string id = System.Text.RegularExpressions.Regex.Match(list, "\"ID\":(\\d+),\"CID\":" + cid + ",\"Seq\":2").Groups[1].Value;
            string upd = "/TWInfoManagement/investmentOpr.aspx?CID=" + cid + "&action=upd&ID=" + id;
            string shown = Site.Text(site.Get(upd));
            StringAssert.Contains("value=\"设备\"", shown);
            site.PostBack(upd, shown, "Button2", "保存", new NameValueCollection
            {
                { "hid_Seq", "2" }, { "txt_TzXM", "设备二期" }, { "txt_TzDate", "2020-01-02" }, { "sel_TzDW", "万元" },
                { "txt_TzJe1", "7" }, { "txt_TzJe2", "0" }, { "txt_TzJe3", "0" }, { "txt_TzJe4", "0" },
            });
            StringAssert.Contains("设备二期", site.Ajax("TWInfoManagement_investment,WebCs", "DTTzInfo", "[" + cid + "]"));
            StringAssert.Contains("parent.refreshPgee()", Site.Text(site.PostBack(upd, Site.Text(site.Get(upd)), "Button3", "删除")));
            list = site.Ajax("TWInfoManagement_investment,WebCs", "DTTzInfo", "[" + cid + "]");
            StringAssert.Contains("厂房", list);
            StringAssert.DoesNotContain("设备", list);
        }
    }
}
