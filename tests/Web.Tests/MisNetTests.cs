using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// MisFrame/MisNet.aspx, the network's overview: the tree's 整个网络 (RightPage.aspx?Id=-2) and 252's misNet.aspx list the
    /// servers, each opening 044's MisServer.aspx; the right frame's overviews post back to the address the tree opened.
    /// </summary>
    [TestFixture]
    public class MisNetTests
    {
        const string SvDb = "SV=127.0.0.1%2c1433&DB=quatatix";

        [Test]
        public void AServerAddedIsListedAndOpensItsOverview()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "SV" + System.Guid.NewGuid().ToString("N").Substring(0, 6);
            string page = Site.Text(site.Get("/MisFrame/addserver.aspx"));
            StringAssert.Contains("top.right.location.href='../MisFrame/misNet.aspx'", Site.Text(site.PostBack("/MisFrame/addserver.aspx", page, "Submit1", "确定", new NameValueCollection { { "ServerN", name }, { "Description", "分部" + name } })));
            string net = Site.Text(site.Get("/MisFrame/misNet.aspx"));
            StringAssert.Contains("<title>整个网络</title>", net);
            StringAssert.Contains(">127.0.0.1,1433</a>", net);
            string link = Regex.Match(net, "<a href=\"(MisServer.aspx\\?SV=" + name + "&[^\"]*)\"[^>]*>分部" + name + "</a>").Groups[1].Value;
            StringAssert.Contains(link, Site.Text(site.Get("/MisFrame/RightPage.aspx?Id=-2&" + SvDb)));
            StringAssert.Contains("<title>分部" + name + "</title>", Site.Text(site.Get("/MisFrame/" + System.Web.HttpUtility.HtmlDecode(link))));
        }

        [Test]
        public void TheOverviewsTheTreeOpensPostBackToTheirAddress()
        {
            var site = new Site();
            site.LoginAsAdmin();
            foreach (var shown in new[] { new[] { "-2", "127.0.0.1,1433</a>" }, new[] { "-1", ">mingcheng</a>" }, new[] { "0", ">客户资料</a>" } })
            {
                string path = "/MisFrame/RightPage.aspx?Id=" + shown[0] + "&" + SvDb, page = Site.Text(site.Get(path));
                // Mono writes the action of a transferred page from the site's root (MisFrame/MisServer.aspx): the page's script sets its own.
                StringAssert.Contains("document.forms[0].action = location.href;", page);
                StringAssert.Contains(shown[1], Site.Text(site.PostBack(path, page, "__EVENTTARGET", "")));
            }
        }
    }
}
