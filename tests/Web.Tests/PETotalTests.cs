using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>049 MisFrame/PETotal.aspx?type=purpose|effect, the main frame's login dialog (gLPETotal on): the purposes or effects to pick.</summary>
    [TestFixture]
    public class PETotalTests
    {
        const string Purpose = "/MisFrame/PETotal.aspx?type=purpose", Effect = "/MisFrame/PETotal.aspx?type=effect";

        [Test]
        public void APurposeComesBackWithTheTextOfOtherAndIsRemembered()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get(Purpose));
            StringAssert.Contains(">查阅资料</label>", page);
            StringAssert.Contains("value=\"4\" onclick=\"showothertext();\"", page);
            string answer = Site.Text(site.PostBack(Purpose, page, "Button1", "确定", new NameValueCollection { { "RadioButtonList1", "4" }, { "Text_OtherInfo", "查'档" } }));
            StringAssert.Contains("window.returnValue='4,查\\u0027档';self.close();", answer);
            answer = Site.Text(site.PostBack(Purpose, page, "Button1", "确定", new NameValueCollection { { "RadioButtonList1", "2" } }));
            StringAssert.Contains("window.returnValue='2,';", answer);
            StringAssert.Contains("value=\"2\" checked=\"checked\"", Site.Text(site.Get(Purpose)));
        }

        [Test]
        public void AnEffectComesBackAsItsNumber()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get(Effect));
            StringAssert.Contains(">基本满意</label>", page);
            StringAssert.DoesNotContain("id=\"Button1\"", page);
            StringAssert.Contains("window.returnValue=3;self.close();", Site.Text(site.PostBack(Effect, page, "Button2", "确定", new NameValueCollection { { "RadioButtonList1", "3" } })));
        }
    }
}
