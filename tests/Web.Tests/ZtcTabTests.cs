using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>265 ZTCTab.aspx (at the root, by its address): the subject terms listed, searched and deleted; 添加 opens 133 as AddZTC.aspx.</summary>
    [TestFixture]
    public class ZtcTabTests
    {
        [Test]
        public void FindsTermsAndDeletesOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            AddZtcTests.Save(site, "/AddZTC.aspx", key + "a", "经济");
            AddZtcTests.Save(site, "/AddZTC.aspx", key + "b", "教育");
            string page = Site.Text(site.Get("/ZTCTab.aspx"));
            StringAssert.Contains("onclick=\"fGhzw(&#39;AddZTC.aspx&#39;,450,290);\"", page);
            page = Find(site, page, key);
            StringAssert.Contains("fGhzw('addZTC.aspx?&ZTCID=" + key + "b',450,290);", page);
            string delete = Regex.Match(page, key + "a</td>.*?__doPostBack\\(&#39;([^&]+)&#39;", RegexOptions.Singleline).Groups[1].Value;
            page = Site.Text(site.PostBack("/ZTCTab.aspx", page, "__EVENTTARGET", delete));
            page = Find(site, page, key);
            StringAssert.DoesNotContain(key + "a<", page);
            StringAssert.Contains(key + "b<", page);
        }

        [Test]
        public void ASearchWithWildcardsAndAQuoteFindsThemLiterally()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            AddZtcTests.Save(site, "/addZTC.aspx", key, "经济");
            string page = Find(site, Site.Text(site.Get("/ZTCTab.aspx")), key.Substring(0, 4) + "*'[");
            StringAssert.Contains("第<span id=\"nowno\">1</span>页", page);
            StringAssert.DoesNotContain(key, page);
        }

        [Test]
        public void TheNextPageOfASearchStaysInTheSearch()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            AddZtcTests.Save(site, "/addZTC.aspx", "x" + Guid.NewGuid().ToString("N").Substring(0, 8), "其他");
            for (int i = 10; i <= 20; i++) AddZtcTests.Save(site, "/addZTC.aspx", key + i, "经济");
            string page = Find(site, Site.Text(site.Get("/ZTCTab.aspx")), key);
            page = Site.Text(site.PostBack("/ZTCTab.aspx", page, "__EVENTTARGET", "nextp"));
            StringAssert.Contains("第<span id=\"nowno\">2</span>页 共<span id=\"count\">2</span>页", page);
            Assert.AreEqual(1, Regex.Matches(page, "addZTC\\.aspx\\?&ZTCID=").Count);
            StringAssert.Contains("ZTCID=" + key, page);
        }

        /// <summary>查询 (an input button run at the server) with the text given.</summary>
        static string Find(Site site, string page, string text)
        {
            return Site.Text(site.PostBack("/ZTCTab.aspx", page, "__EVENTTARGET", "Find", new NameValueCollection { { "FindText", text } }));
        }
    }
}
