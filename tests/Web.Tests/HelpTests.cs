using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>345 MisFrame/Help.aspx, the top bar's 帮助: the licence the dongle gives (none here: the learning edition, no serial).</summary>
    [TestFixture]
    public class HelpTests
    {
        [Test]
        public void WithoutADongleTheLearningEditionIsShown()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("window.open(&#39;Help.aspx&#39;);", Site.Text(site.Get("/MisFrame/Top.aspx")));
            string page = Site.Text(site.Get("/MisFrame/Help.aspx"));
            StringAssert.Contains("<span id=\"Ver_No\"> 学习版&nbsp</span>", page);
            StringAssert.Contains("<span id=\"SSUserMun_no\">按服务器授权</span>", page);
            StringAssert.Contains("<span id=\"User_Name\">系统管理员</span>", page);
        }
    }
}
