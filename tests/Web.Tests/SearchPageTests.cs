using System.Collections.Specialized;
using System.Net;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 151 Search/Default.aspx, the search home that the top bar's 信息检索 opens (MisInfoSearch on), and
    /// 346 Search/SearchPage.aspx, where its search button sends the keyword; each shows the module
    /// links that the system parameters turn on.
    /// </summary>
    [TestFixture]
    public class SearchPageTests
    {
        [Test]
        public void TheTopBarOpensTheSearchHomeWhichSendsTheKeywordOn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            // The top bar's 信息检索 opens its page with the working server and database (popWin).
            string top = Site.Text(site.Get("/MisFrame/Top.aspx"));
            string link = Regex.Match(top, "InfoSearch: \"([^\"]*)\"").Groups[1].Value + "SV=127.0.0.1%2C1433&DB=quatatix";
            string path = new System.Uri(new System.Uri(Site.Root + "/MisFrame/Top.aspx"), link).PathAndQuery;
            Assert.AreEqual(Site.Dir + "/Search/Default.aspx?SV=127.0.0.1%2C1433&DB=quatatix", path);
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("<span id=\"LoginBar1_CName\">系统管理员</span>", page);
            StringAssert.Contains("[重新登录]", page);

            string found = Site.Follow(path, site.PostBack(path, page, "FindButton", "检索", new NameValueCollection { { "KeyWord", "年度 报告&计划" } }));
            StringAssert.AreEqualIgnoringCase("/Search/SearchPage.aspx?UrlCode=True&wd=%e5%b9%b4%e5%ba%a6+%e6%8a%a5%e5%91%8a%26%e8%ae%a1%e5%88%92", found);
            HttpWebResponse r = site.Get(found);
            Assert.AreEqual(HttpStatusCode.OK, r.StatusCode);
            StringAssert.Contains("name=\"KeyWord\" id=\"KeyWord\" type=\"text\" value=\"年度 报告&amp;计划\"", Site.Text(r));
        }

        [Test]
        public void TheModuleLinksFollowTheSystemParameters()
        {
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("MisClientManage", "on"))
            using (Data.SysPara("MisInfoBox", "YES"))
            {
                foreach (string page in new[] { "/Search/Default.aspx", "/Search/SearchPage.aspx" })
                {
                    string text = Site.Text(site.Get(page));
                    StringAssert.IsMatch("id=\"MisCM\"[^>]*Onclick=\"chFindType\\(this\\);\"", text, page);
                    StringAssert.IsMatch("id=\"MisFileBox\"[^>]*style=\"display:none;\"", text, page);
                    StringAssert.IsMatch("id=\"MisFileBox_ZJ\"[^>]*style=\"display:none;\"", text, page);
                }
            }
        }
    }
}
