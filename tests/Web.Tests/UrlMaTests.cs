using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>140 Text/urlma.aspx?str=, a test page: its button shows the query's str HTML-encoded.</summary>
    [TestFixture]
    public class UrlMaTests
    {
        [Test]
        public void TheButtonShowsTheValueEncoded()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/Text/urlma.aspx?str=a%26b%22";
            StringAssert.Contains("<span id=\"Label1\">a&amp;b&quot;</span>", Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button1", "Button")));
        }
    }
}
