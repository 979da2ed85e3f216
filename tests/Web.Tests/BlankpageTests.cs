using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>114 Control/HtmlEditor/MediaEditor/blankpage.aspx?CID=&amp;TAB=, the body of 110's editor: the entry's stored HTML.</summary>
    [TestFixture]
    public class BlankpageTests
    {
        [Test]
        public void TheBodyHoldsTheStoredHtmlOfEachEntry()
        {
            var site = new Site();
            site.LoginAsAdmin();
            foreach (string body in new[] { "<p>甲 <b>正文</b></p>", "<p>乙</p>" })
            {
                long cid = Data.AddFile(0, "网页");
                HtmlFileTests.Save(site, cid, body);
                Assert.AreEqual(body, Body(site, cid, ""));
            }
        }

        [Test]
        public void ADaybookBodyStartsEmpty()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Data.AddFile(0, "网页");
            HtmlFileTests.Save(site, cid, "<p>正文</p>");
            Assert.AreEqual("", Body(site, cid, "daybookfiles"));
        }

        static string Body(Site site, long cid, string tab)
        {
            string page = Site.Text(site.Get("/Control/HtmlEditor/MediaEditor/blankpage.aspx?CID=" + cid + "&TAB=" + tab));
            return Regex.Match(page, "<body id=\"EditBody\"[^>]*>(.*)</body>", RegexOptions.Singleline).Groups[1].Value;
        }
    }
}
