using System.Net;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>025 MisFrame/err.aspx: the message of the error code that a page redirects with.</summary>
    [TestFixture]
    public class ErrPageTests
    {
        const string Page = "/MisFrame/err.aspx";

        [Test]
        public void ShowsTheMessageOfItsCode()
        {
            HttpWebResponse r = new Site().Get(Page + "?err=8");
            Assert.AreEqual(HttpStatusCode.OK, r.StatusCode);
            StringAssert.Contains("<div id=\"meg\">用户名或密码错误</div>", Site.Text(r));
        }

        [Test]
        public void ACodeItDoesNotKnowShowsNoMessage()
        {
            StringAssert.Contains("<div id=\"meg\"></div>", Site.Text(new Site().Get(Page + "?err=11")));
        }

        [Test]
        public void ReturnAfterAWrongCheckCodeGoesBackToTheLogin()
        {
            var site = new Site();
            string page = Site.Text(site.Get(Page + "?err=9"));
            HttpWebResponse r = site.PostBack(Page + "?err=9", page, "Button2", "返回");
            Assert.AreEqual(HttpStatusCode.Found, r.StatusCode);
            Assert.AreEqual(Site.Dir + "/MisFrame/login.aspx", r.Headers["Location"]);
        }

        [Test]
        public void ReturnGoesBackToThePageThatSentThere()
        {
            var request = (HttpWebRequest)WebRequest.Create(Site.Root + Page + "?err=1");
            request.Referer = Site.Root + "/Forum/Forum_Subject.aspx?CID=1";
            string page = Site.Text((HttpWebResponse)request.GetResponse());
            HttpWebResponse r = new Site().PostBack(Page + "?err=1", page, "Button2", "返回");
            Assert.AreEqual(HttpStatusCode.Found, r.StatusCode);
            Assert.AreEqual(Site.Dir + "/Forum/Forum_Subject.aspx", r.Headers["Location"]);
        }
    }
}
