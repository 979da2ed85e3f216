using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>315 Property/Card_ZW.aspx?CID=, an entry's body in the HTML editor (331): the card's 超文本正文修改 tab.</summary>
    [TestFixture]
    public class CardZwTests
    {
        [Test]
        public void TheCardsBodyTabShowsAndSavesTheBodyOfEachFile()
        {
            var site = new Site();
            site.LoginAsAdmin();
            foreach (string body in new[] { "<p>第一 <b>正文</b></p>", "<p>第二</p>" })
            {
                long file = Data.AddFile(0, "正文");
                string card = Site.Text(site.Get("/Property/mireMexCards.aspx?ItemID=" + file));
                string path = "/Property/" + Regex.Match(card, "id=\"IFRAME_9\"[^>]* lang=\"([^\"]+)\"").Groups[1].Value;
                string page = Site.Text(site.Get(path));
                Assert.AreEqual("<script>parent.isClose++;</script>", Save(site, path, page, body));
                StringAssert.Contains(">" + HttpUtility.HtmlEncode(body) + "</textarea>", Site.Text(site.Get(path)));
            }
        }

        [Test]
        public void WithoutAnEntryNothingIsSaved()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/Property/Card_ZW.aspx"));
            StringAssert.Contains("id=\"EditControl1_content\"", Save(site, "/Property/Card_ZW.aspx", page, "<p>x</p>"));
        }

        /// <summary>保存: tType Save and the editor's HTML, URL-coded into its text box.</summary>
        static string Save(Site site, string path, string page, string body)
        {
            return Site.Text(site.PostBack(path, page, "tType", "Save", new NameValueCollection { { "EditControl1$content", Uri.EscapeDataString(body) } }));
        }
    }
}
