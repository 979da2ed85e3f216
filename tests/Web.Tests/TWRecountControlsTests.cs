using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// The TW statistics controls that 273's TWInfoManagement/Recount/recount.aspx renders by its Ajax GetTableHTML (074 TSTZ, 095 TZQY,
    /// 261 ZZQY, 317 TSAJ, TBDJ, TZDJ), counting what 024's, 032's and 016's pages put in: under the enterprise root
    /// (mireMexTWInfoEid) the areas 台中 (一厂, 合资, a member: 6000 in 2020, then 100 more) and 台北 (二厂, 独资: 20000 in 2020); under
    /// the case root (mireMexTWInfoTid) the area 台中 with 欠薪 (台商, 2020-01-02) and 欠款 (台胞, 2021-03-02).
    /// </summary>
    [TestFixture]
    public class TWRecountControlsTests
    {
        Site site;
        IDisposable enterprises, cases;

        [OneTimeSetUp]
        public void PutIn()
        {
            site = new Site();
            site.LoginAsAdmin();
            long e = Convert.ToInt64(Data.AddCategory(0, "单位库", "").Rows[0]["ID"]), t = Convert.ToInt64(Data.AddCategory(0, "投诉库", "").Rows[0]["ID"]);
            enterprises = Data.SysPara("mireMexTWInfoEid", e.ToString());
            cases = Data.SysPara("mireMexTWInfoTid", t.ToString());
            long one = Enterprise(e, "台中", "一厂", "合资", "是"), two = Enterprise(e, "台北", "二厂", "独资", "否");
            Invest(one, "2020-03-01", "6000");
            Invest(one, "2020-05-01", "100");
            Invest(two, "2020-06-01", "20000");
            long area = Area(t, "台中");
            Case(area, "欠薪", "2020-01-02", "台商");
            Case(area, "欠款", "2021-03-02", "台胞");
        }

        [OneTimeTearDown]
        public void Restore()
        {
            enterprises?.Dispose();
            cases?.Dispose();
        }

        string Table(string name, string area)
        {
            return Regex.Unescape(site.Ajax("TWInfoManagement_Recount_recount,Web", "GetTableHTML", "[\"" + name + "\",\"2020-01-01\",\"2020-12-31\",\"2020\",\"" + area + "\"]"));
        }

        static long Area(long root, string name) { return Convert.ToInt64(Data.AddCategory(root, name, "").Rows[0]["ID"]); }

        long Enterprise(long root, string area, string name, string kind, string member)
        {
            string page = "/TWInfoManagement/EnterpriseInfo.aspx?CID=" + Area(root, area);
            string added = Site.Text(site.PostBack(page, Site.Text(site.Get(page)), "Button1", "新建", new NameValueCollection
            {
                { "txt_subject", name }, { "txt_fileDate", "2020-01-02" }, { "sel_area", area }, { "sel_enterpriseProperty", kind }, { "radio_anAssociator", member },
            }));
            return long.Parse(Regex.Match(added, @"addFinish\((\d+)\)").Groups[1].Value);
        }

        void Invest(long enterprise, string date, string amount)
        {
            string page = "/TWInfoManagement/investmentOpr.aspx?CID=" + enterprise + "&action=add";
            StringAssert.Contains("refreshPgee", Site.Text(site.PostBack(page, Site.Text(site.Get(page)), "Button1", "新增", new NameValueCollection
            {
                { "txt_TzXM", "厂房" }, { "txt_TzDate", date }, { "sel_TzDW", "万元" }, { "txt_TzJe1", amount }, { "txt_TzJe2", amount }, { "txt_TzJe3", "0" }, { "txt_TzJe4", "0" },
            })));
        }

        void Case(long area, string subject, string date, string who)
        {
            string page = "/TWInfoManagement/ComplainOpr.aspx?type=Register&action=RegisterS&CID=" + area;
            StringAssert.Contains("registerFinish(", Site.Text(site.PostBack(page, Site.Text(site.Get(page)), "Button1", "登记", new NameValueCollection
            {
                { "txt_subject", subject }, { "txt_fileDate", date }, { "sel_area", "台中" }, { "radio_TSorTB", who },
                { "sel_caseSource", "来信" }, { "sel_caseKind", "涉诉案件" }, { "sel_caseProperty", "民事案件" }, { "ta_caseCause", "工资未付" },
            })));
        }

        static string Cells(params object[] values) { return "<td>" + string.Join("</td><td>", values) + "</td>"; }

        [Test]
        public void TstzCountsTheInvestmentsOfTheYearByAmount()
        {
            string table = Table("TSTZ", "");
            StringAssert.Contains(Cells("1000万以下", 1, 100, 100, 0), table);
            StringAssert.Contains(Cells("5000万-1亿", 1, 6000, 6000, 0), table);
            StringAssert.Contains(Cells("合计", 3, 26100, 26100, 0), table);
        }

        [Test]
        public void TstzOfAnAreaCountsOnlyItsEnterprises()
        {
            StringAssert.Contains(Cells("合计", 2, 6100, 6100, 0), Table("TSTZ", "台中"));
        }

        [Test]
        public void TzqyCountsTheEnterprisesByKindAndTheCapitalAdded()
        {
            StringAssert.Contains(Cells("2020年", 1, 20000, 1, 6000, 6000, 0, 0, 0, 1, 100, 100, 2, 26100, 26100, 0), Table("TZQY", ""));
        }

        [Test]
        public void ZzqyListsTheEnterprisesThatAddedCapital()
        {
            string table = Table("ZZQY", "");
            StringAssert.Contains(Cells("台中", "*一厂", 1, 100, 100, 0), table);
            StringAssert.DoesNotContain("二厂", table);
        }

        [Test]
        public void TsajCountsTheCasesOfTheDatesByArea()
        {
            StringAssert.Contains(Cells("台中", 1, 1, 0, 0), Table("TSAJ", "台中"));
        }

        [Test]
        public void TbdjListsEveryCase()
        {
            string table = Table("TBDJ", "台中");
            StringAssert.Contains("欠薪", table);
            StringAssert.Contains("欠款", table);
        }

        [Test]
        public void TzdjListsTheCasesOfTheDatesOnly()
        {
            string table = Table("TZDJ", "台中");
            StringAssert.Contains(Cells("欠薪", "2020-01-02", "台中", "台商"), table);
            StringAssert.DoesNotContain("欠款", table);
        }
    }
}
