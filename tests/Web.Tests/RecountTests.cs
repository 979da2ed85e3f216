using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 273 TWInfoManagement/Recount/recount.aspx: the chosen statistics control (XZTZ 新增投资, TZXM 投资项目) of the
    /// enterprises under the TW root mireMexTWInfoEid or its area folder, rendered by Ajax GetTableHTML and sent as Excel.
    /// </summary>
    [TestFixture]
    public class RecountTests
    {
        const string Page = "/TWInfoManagement/Recount/recount.aspx", Type = "TWInfoManagement_Recount_recount,Web";
        Site site;
        string root;

        /// <summary>一厂 in the area folder 城区 with two investments of 2020 (5, 7), 二厂 in the root with one of 2020 (3) and one of 2019.</summary>
        [OneTimeSetUp]
        public void Investments()
        {
            site = new Site();
            site.LoginAsAdmin();
            root = Data.AddCategory(0, "单位库", "").Rows[0]["ID"].ToString();
            long area = Convert.ToInt64(Data.AddCategory(long.Parse(root), "城区", "").Rows[0]["ID"]);
            Invest(Data.AddFile(area, "一厂"), "2020-01-02", "5", "2020-03-04", "7");
            Invest(Data.AddFile(long.Parse(root), "二厂"), "2020-03-05", "3", "2019-06-07", "100");
        }

        void Invest(long cid, params string[] dateAmounts)
        {
            string add = "/TWInfoManagement/investmentOpr.aspx?CID=" + cid + "&action=add";
            for (int i = 0; i < dateAmounts.Length; i += 2)
                site.PostBack(add, Site.Text(site.Get(add)), "Button1", "新增", new NameValueCollection
                {
                    { "txt_TzXM", "项目" }, { "txt_TzDate", dateAmounts[i] }, { "sel_TzDW", "万元" },
                    { "txt_TzJe1", dateAmounts[i + 1] }, { "txt_TzJe2", "0" }, { "txt_TzJe3", "0" }, { "txt_TzJe4", "0" },
                }).Close();
        }

        string Table(string name, string area)
        {
            using (Data.SysPara("mireMexTWInfoEid", root))
                return System.Text.RegularExpressions.Regex.Unescape(site.Ajax(Type, "GetTableHTML", "[\"" + name + "\",\"2020-1-1\",\"2020-12-31\",\"2020\",\"" + area + "\"]"));
        }

        [Test]
        public void LoadsWithTheYearsAndDates()
        {
            string text = Site.Text(site.Get(Page));
            StringAssert.Contains("<option selected=\"selected\" value=\"" + DateTime.Now.Year + "\">", text);
            StringAssert.Contains("value=\"" + DateTime.Now.ToShortDateString() + "\"", text);
        }

        [Test]
        public void CountsTheNewInvestmentsOfTheYearByMonth()
        {
            string html = Table("XZTZ", "");
            StringAssert.IsMatch(@"<td>1</td><td>万元</td><td>1</td><td>1</td><td>5</td>", html);
            StringAssert.IsMatch(@"<td>3</td><td>万元</td><td>2</td><td>2</td><td>10</td>", html);
            StringAssert.IsMatch(@"<td>合计</td><td>万元</td><td>2</td><td>3</td><td>15</td>", html);
        }

        [Test]
        public void ListsTheInvestingEnterprisesOfAnArea()
        {
            string html = Table("TZXM", "城区");
            StringAssert.IsMatch(@"<td>一厂</td><td>万元</td><td>2</td><td>12</td>", html);
            StringAssert.DoesNotContain("二厂", html);
        }

        [Test]
        public void ExportsTheTableAsExcel()
        {
            string page = Site.Text(site.Get(Page));
            System.Net.HttpWebResponse export;
            using (Data.SysPara("mireMexTWInfoEid", root))
                export = site.PostBack(Page, page, "ExcelButton", "导出Excel", new NameValueCollection { { "Select1", "XZTZ" }, { "Select2", "2020" }, { "Select3", "" } });
            StringAssert.StartsWith("application/vnd.ms-excel", export.ContentType);
            string text = Site.Text(export);
            StringAssert.Contains("<td>合计</td>", text);
            StringAssert.DoesNotContain("ExcelButton", text);
        }

        [Test]
        public void AnUnknownTableGivesNothing()
        {
            StringAssert.Contains("\"value\":\"\",", Table("XXXX", "").Replace(" ", ""));
        }
    }
}
