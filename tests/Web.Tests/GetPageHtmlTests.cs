using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>030 Exam/GetPageHtml.aspx, a test page: the HTML of the address typed (here a page of this site), or its text without tags; only http(s), and no address of this machine or its private network but the site's own (SiteUrl). Its WebClient button first asks this site's main frame (the setting SiteUrl).</summary>
    [TestFixture]
    public class GetPageHtmlTests
    {
        [Test]
        public void ShowsThePageOfTheAddressTyped()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/Exam/GetPageHtml.aspx", page = Site.Text(site.Get(path));
            var url = new NameValueCollection { { "UrlText", Site.Root + "/MisFrame/err.aspx" } };
            StringAssert.Contains("&lt;html", Site.Text(site.PostBack(path, page, "WebRequestButton", "WebRequest", url)));
            StringAssert.DoesNotContain("&lt;html", Site.Text(site.PostBack(path, page, "GetText", "GetText", url)));
            var ftp = new NameValueCollection { { "UrlText", "ftp://127.0.0.1/x" } };
            StringAssert.Contains("Only http and https addresses are supported.", Site.Text(site.PostBack(path, page, "GetText", "GetText", ftp)));
        }

        [Test]
        public void RefusesAnAddressOfThisMachineOutsideTheSite()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/Exam/GetPageHtml.aspx", page = Site.Text(site.Get(path));
            var url = new NameValueCollection { { "UrlText", Site.Root.Replace("127.0.0.1", "localhost") + "/MisFrame/err.aspx" } };
            string answer = Site.Text(site.PostBack(path, page, "WebRequestButton", "WebRequest", url));
            StringAssert.Contains("Only public addresses are supported.", answer);
            StringAssert.DoesNotContain("&lt;html", answer);
        }

        [Test]
        public void TheWebClientButtonFirstAsksThisSitesMainFrame()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/Exam/GetPageHtml.aspx";
            var url = new NameValueCollection { { "UrlText", Site.Root + "/MisFrame/err.aspx" } };
            string answer = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "WebClientButton", "WebClient", url));
            StringAssert.StartsWith(Site.Root + "/MisFrame/manage.aspx", answer);
            StringAssert.Contains("&lt;html", answer);
            // Clicked again, the form sends back the HTML the box shows; the first click's connections are free again.
            url.Add("ContentHtml", "<html><body>err</body></html>");
            StringAssert.Contains("&lt;html", Site.Text(site.PostBack(path, answer, "WebClientButton", "WebClient", url)));
        }
    }
}
