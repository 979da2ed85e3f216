using System;
using System.Data.SqlClient;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>328 BGQXTab.aspx (at the root, by its address): the retention periods listed, in pages, and deleted.</summary>
    [TestFixture]
    public class BgqxTabTests
    {
        [Test]
        public void DeletesTwoPeriods()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string a = Add(), b = Add();
            string page = Site.Text(site.Get("/BGQXTab.aspx"));
            StringAssert.Contains(">" + a + "</td>", page);
            page = Delete(site, Delete(site, page, a), b);
            StringAssert.DoesNotContain(">" + a + "</td>", page);
            StringAssert.DoesNotContain(">" + b + "</td>", page);
            StringAssert.Contains(">永久</td>", page);
        }

        [Test]
        public void DeletingTheOnlyRowOfTheLastPageShowsThePageBefore()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/BGQXTab.aspx"));
            while (!page.Contains("共<span id=\"count\">2</span>页")) { Add(); page = Site.Text(site.Get("/BGQXTab.aspx")); }
            page = Site.Text(site.PostBack("/BGQXTab.aspx", page, "__EVENTTARGET", "lastp"));
            StringAssert.Contains("第<span id=\"nowno\">2</span>页", page);
            page = Delete(site, page, Regex.Match(page, "<td>\\d+</td><td>([^<]+)</td>").Groups[1].Value);
            StringAssert.Contains("第<span id=\"nowno\">1</span>页 共<span id=\"count\">1</span>页", page);
            Sql("delete from BGQX where ID >= 100000", 0);
        }

        /// <summary>A new retention period, named after its ID (no page of the program adds one: AddBGQX.aspx stands in no part).</summary>
        static string Add()
        {
            int id = Ids.Next(100000, 999999);
            Sql("insert into BGQX (ID, BGQX) values (@ID, '期限' || @ID)", id);
            return "期限" + id;
        }

        static readonly Random Ids = new Random();

        static void Sql(string text, int id)
        {
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                new SqlCommand(text, cn) { Parameters = { new SqlParameter("@ID", id) } }.ExecuteNonQuery();
            }
        }

        /// <summary>The row's 删除 (its confirm accepted).</summary>
        static string Delete(Site site, string page, string name)
        {
            string target = Regex.Match(page, ">" + name + "</td>.*?__doPostBack\\(&#39;([^&]+)&#39;", RegexOptions.Singleline).Groups[1].Value;
            return Site.Text(site.PostBack("/BGQXTab.aspx", page, "__EVENTTARGET", target));
        }
    }
}
