using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>029 PdfTest/getHttpInfo.aspx, a test page: posts to the login page of this site (the setting SiteUrl of Web.config) and shows the page it answers (saved in the temporary folder).</summary>
    [TestFixture]
    public class GetHttpInfoTests
    {
        [Test]
        public void ShowsTheLoginPageOfThisSite()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("<title>用户登录</title>", Site.Text(site.Get("/PdfTest/getHttpInfo.aspx")));
        }
    }
}
