using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>029 PdfTest/getHttpInfo.aspx, a test page: logs into a site named in its code and shows a page of it (saved in the temporary folder); that site can't be reached from here: it shows the exception instead.</summary>
    [TestFixture]
    public class GetHttpInfoTests
    {
        [Test]
        public void ShowsWhyThePageCouldNotBeHad()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.IsMatch("^System\\.\\w+Exception", Site.Text(site.Get("/PdfTest/getHttpInfo.aspx")));
        }
    }
}
