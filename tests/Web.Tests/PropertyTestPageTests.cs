using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>254 PropertyTest/test.aspx, a test page of 204's pager: a page number chosen comes to the page's GotoPage.</summary>
    [TestFixture]
    public class PropertyTestPageTests
    {
        [Test]
        public void ThePageChosenComesToThePage()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/PropertyTest/test.aspx", page = Site.Text(site.Get(path));
            StringAssert.StartsWith("第6页", Site.Text(site.PostBack(path, page, "__EVENTTARGET", "PagesControl1$Go", new NameValueCollection { { "PagesControl1$nPageInde", "5" } })));
        }
    }
}
