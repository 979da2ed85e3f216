using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>045 ChatNew/msgbox.aspx?action=&amp;scn=, a chat request's box (no page of the parts opens it yet: asked by its address).</summary>
    [TestFixture]
    public class MsgboxTests
    {
        [Test]
        public void AChatRequestGetsItsAnswersAndAnUnknownOneNone()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/ChatNew/msgbox.aspx?action=askxs&scn=%E5%BC%A0%26%E4%B8%89"));
            StringAssert.Contains("<span id=\"cn\">张&amp;三</span> <span id=\"at\">请求与你交谈！</span>", page);
            StringAssert.IsMatch("id=\"ok\"[^>]*value=\"接受\"[^>]*onclick=\"acceptChatws_xs\\(\\)\"|onclick=\"acceptChatws_xs\\(\\)\"[^>]*value=\"接受\"", page);
            StringAssert.Contains("<tr id=\"tr_tit\" style=\"display:;\">", page);
            page = Site.Text(site.Get("/ChatNew/msgbox.aspx?action=other"));
            StringAssert.DoesNotContain("接受", page);
        }
    }
}
