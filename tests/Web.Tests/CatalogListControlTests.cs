using System;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 144 TWInfoManagement/CatalogListControl.ascx, the TW catalog list: its Ajax method GetPageHTML gives
    /// the breadcrumb and one page of a catalog's list (272's unit list, CatalogList_Dw.ascx) with 084's
    /// page bar (CatalogList_pageBar.ascx). No page of the program hosts the control yet: its Ajax path
    /// is asked as the control's client script asks it.
    /// </summary>
    [TestFixture]
    public class CatalogListControlTests
    {
        [Test]
        public void TheListShowsACatalogPageByPageWithItsPath()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = Guid.NewGuid().ToString("N").Substring(0, 8);
            long top = Convert.ToInt64(Data.AddCategory(0, "台办" + name, "").Rows[0]["ID"]);
            long units = Convert.ToInt64(Data.AddCategory(top, "单位" + name, "").Rows[0]["ID"]);
            Data.AddFile(units, "甲单位" + name);
            Data.AddFile(units, "乙单位" + name);

            string first = GetPageHTML(site, units, 0);
            StringAssert.Contains("<b>位置：</b>\\台办" + name + "\\单位" + name, first);
            StringAssert.Contains("甲单位" + name, first);
            StringAssert.DoesNotContain("乙单位" + name, first);
            StringAssert.Contains("2项", first);
            StringAssert.Contains("1/2页", first);
            StringAssert.Contains("UpPageto(" + top + ")", first);

            string second = GetPageHTML(site, units, 1);
            StringAssert.Contains("乙单位" + name, second);
            StringAssert.DoesNotContain("甲单位" + name, second);
            StringAssert.Contains("2/2页", second);
        }

        [Test]
        public void APagePastTheEndShowsTheLastPage()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = Guid.NewGuid().ToString("N").Substring(0, 8);
            long units = Convert.ToInt64(Data.AddCategory(0, "单位" + name, "").Rows[0]["ID"]);
            Data.AddFile(units, "甲单位" + name);
            Data.AddFile(units, "乙单位" + name);

            string page = GetPageHTML(site, units, 5);
            StringAssert.Contains("乙单位" + name, page);
            StringAssert.Contains("2/2页", page);
            StringAssert.DoesNotContain("上一级", page);
        }

        [Test]
        public void CatalogZeroIsTheRootThatTheSystemParameterOfTheTypeNames()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = Guid.NewGuid().ToString("N").Substring(0, 8);
            long units = Convert.ToInt64(Data.AddCategory(0, "单位" + name, "").Rows[0]["ID"]);
            Data.AddFile(units, "甲单位" + name);

            using (Data.SysPara("mireMexTWInfoEid", units.ToString()))
                StringAssert.Contains("甲单位" + name, GetPageHTML(site, 0, 0));
            StringAssert.StartsWith("{\"value\":[\"错误！\"", GetPageHTML(site, 0, 0));
        }

        /// <summary>GetPageHTML("Catalog", "DW", cid, one entry a page, index) in the site's session; its answer unescaped.</summary>
        static string GetPageHTML(Site site, long cid, int index)
        {
            string answer = Regex.Unescape(site.Ajax("TWInfoManagement_CatalogListControl,Web", "GetPageHTML", "[\"Catalog\",\"DW\"," + cid + ",1," + index + "]"));
            StringAssert.EndsWith(",\"error\":null}", answer);
            return answer;
        }
    }
}
