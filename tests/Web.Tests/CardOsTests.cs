using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>246 Property/Card_OS.aspx?CID=&amp;DB=&amp;RIG=, the 搜索条件 tab of a saved search's card (217): its conditions and the category it searches.</summary>
    [TestFixture]
    public class CardOsTests
    {
        [Test]
        public void TheConditionsSavedAreReadBackAndDeleted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long search = SavedSearch(site, "查询" + name);
            long target = Convert.ToInt64(Data.AddCategory(0, "合同" + name, null).Rows[0]["ID"]);
            StringAssert.Contains("lang=\"Card_OS.aspx?CID=" + search + "&amp;DB=quatatix&amp;RIG=True\"", Site.Text(site.Get("/Property/mireMexCards.aspx?ItemID=" + search)));
            string tab = "/Property/Card_OS.aspx?CID=" + search + "&DB=quatatix&RIG=True";
            string page = Site.Text(site.Get(tab));
            var fields = new NameValueCollection { { "txtSearch", "报告" }, { "txtDate1", "2020-01-01" }, { "txtDate2", "2020-12-31" }, { "RdF", "Radio2" }, { "txtCategoryID", target.ToString() },
                                                   { "ChCatalog", "on" }, { "CheckBox1", "on" }, { "dbList1", "题名" }, { "Order1", "RadioButton2" }, { "Order2", "RadioButton3" } };
            StringAssert.StartsWith("<script>alert('修改完成！')</script>", Site.Text(site.PostBack(tab, page, "__EVENTTARGET", "butSubmit", fields)));
            page = Site.Text(site.Get(tab));
            StringAssert.Contains("value=\"报告\"", page);
            StringAssert.Contains("value=\"\\合同" + name + "\"", page);
            StringAssert.IsMatch("<option selected=\"selected\" value=\"题名\">", page);
            StringAssert.IsMatch("id=\"RadioButton2\"[^>]*checked", page);
            StringAssert.StartsWith("<script>alert('删除完成！')</script>", Site.Text(site.PostBack(tab, page, "__EVENTTARGET", "butDel", Shown)));
            page = Site.Text(site.Get(tab));
            StringAssert.Contains("可以设置分类路径", page);
            StringAssert.DoesNotContain("报告", page);
        }

        [Test]
        public void AFileCanNotBeTheCategorySearched()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "类" + Guid.NewGuid().ToString("N").Substring(0, 6), null).Rows[0]["ID"]);
            long file = Data.AddFile(folder, "报告");
            site.Get("/Property/Card_OS.aspx?CID=" + folder + "&DB=quatatix&RIG=True").Close();
            StringAssert.Contains("×你选择的目录不能指定为分类！", Regex.Unescape(site.Ajax("Property_Card_OS,Web", "GetSubject", "[" + file + "]")));
        }

        [Test]
        public void RigInTheAddressChangesNothingWithoutTheRightToWrite()
        {
            var admin = new Site();
            admin.LoginAsAdmin();
            long search = SavedSearch(admin, "查询" + Guid.NewGuid().ToString("N").Substring(0, 6));
            string tab = "/Property/Card_OS.aspx?CID=" + search + "&DB=quatatix&RIG=True";
            admin.PostBack(tab, Site.Text(admin.Get(tab)), "__EVENTTARGET", "butSubmit", new NameValueCollection(Shown) { { "txtSearch", "报告" } }).Close();
            Site site = Attendance.NewUser(out int uid);
            Data.AddRight(search, uid, 12); // reads the search, writes nothing
            site.PostBack(tab, Site.Text(site.Get(tab)), "__EVENTTARGET", "butSubmit", new NameValueCollection(Shown) { { "txtSearch", "通知" } }).Close();
            site.PostBack(tab, Site.Text(site.Get(tab)), "__EVENTTARGET", "butDel", Shown).Close();
            string page = Site.Text(admin.Get(tab));
            StringAssert.Contains("value=\"报告\"", page);
            StringAssert.DoesNotContain("通知", page);
        }

        // The dates and radio buttons a browser posts as the page shows them.
        static readonly NameValueCollection Shown = new NameValueCollection { { "txtDate1", "2020-01-01" }, { "txtDate2", "2020-12-31" }, { "RdF", "Radio2" }, { "Order1", "RadioButton2" }, { "Order2", "RadioButton3" } };

        /// <summary>A saved search (保存的查询) made at the top by 208's dialog, as the tree's 新建目录 makes one; gives its ID.</summary>
        static long SavedSearch(Site site, string subject)
        {
            string dialog = "/File/mireMexAddCategory.aspx?PID=0&suf=Category";
            var fields = new NameValueCollection { { "Suffix", "#Category" }, { "Rela", "HSearch" }, { "Mode", "0" }, { "Subject", subject }, { "txtCategory_No", "0" } };
            string page = Site.Text(site.PostBack(dialog, Site.Text(site.Get(dialog)), "SubMit_B", "确定", fields));
            var m = Regex.Match(page, "ItemID=(\\d+)&");
            Assert.IsTrue(m.Success, page);
            return long.Parse(m.Groups[1].Value);
        }
    }
}
