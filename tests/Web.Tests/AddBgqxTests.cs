using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>AddBGQX.aspx[?ID=&amp;BGQX=], 328 BGQXTab's 添加 and a row's 修改: a retention period added, or renamed.</summary>
    [TestFixture]
    public class AddBgqxTests
    {
        [Test]
        public void AddsTwoPeriodsAndRenamesOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("fGhzw(&#39;AddBGQX.aspx&#39;,450,290);", Site.Text(site.Get("/BGQXTab.aspx")));
            string a = "期限" + Guid.NewGuid().ToString("N").Substring(0, 6), b = a + "乙";
            StringAssert.StartsWith("<script>window.returnValue='OK';", Save(site, "/AddBGQX.aspx", a));
            Save(site, "/AddBGQX.aspx", b);
            string edit = Regex.Match(Site.Text(site.Get("/BGQXTab.aspx")), ">" + b + "</td>.*?fGhzw\\('([^']+)'", RegexOptions.Singleline).Groups[1].Value;
            StringAssert.StartsWith("addBGQX.aspx?ID=", edit);
            StringAssert.Contains("value=\"" + b + "\"", Site.Text(site.Get("/" + edit)));
            Save(site, "/" + edit, a + "丙");
            string page = Site.Text(site.Get("/BGQXTab.aspx"));
            StringAssert.Contains(">" + a + "</td>", page);
            StringAssert.Contains(">" + a + "丙</td>", page);
            StringAssert.DoesNotContain(">" + b + "</td>", page);
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                new SqlCommand("delete from BGQX where BGQX like @A", cn) { Parameters = { new SqlParameter("@A", a + "%") } }.ExecuteNonQuery();
            }
        }

        [Test]
        public void APeriodWithoutItsNameIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.StartsWith("<script>alert('请输入保管期限');</script>", Save(site, "/AddBGQX.aspx", " "));
        }

        /// <summary>The dialog's 确定 (a server button: __doPostBack('OK')) with the name given.</summary>
        static string Save(Site site, string path, string name)
        {
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "OK", new NameValueCollection { { "BGQX", name } }));
        }
    }
}
