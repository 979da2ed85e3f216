using System.Net;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>044 MisFrame/MisServer.aspx, the server overview in the main frame's right frame.</summary>
    [TestFixture]
    public class MisServerTests
    {
        [Test]
        public void TheRightFramesServerOverviewListsTheServersDatabases()
        {
            var site = new Site();
            site.LoginAsAdmin();
            foreach (string path in new[] { "/MisFrame/MisServer.aspx?SV=127.0.0.1,1433", "/MisFrame/RightPage.aspx?SV=127.0.0.1%2c1433&DB=quatatix&Id=-1" })
            {
                HttpWebResponse r = site.Get(path);
                Assert.AreEqual(HttpStatusCode.OK, r.StatusCode, path);
                string page = Site.Text(r);
                StringAssert.Contains("id=\"database_info\"", page, path);
                StringAssert.Contains("db=\"quatatix\" dbdesc=\"\" target=\"_self\" type=\"db\">quatatix</a>", page, path);
                StringAssert.Contains("misDataBase.aspx?SV=127.0.0.1%2c1433&amp;SVDesc=127.0.0.1%2c1433&amp;DB=quatatix", page, path);
            }
        }

        [Test]
        public void TheOverviewAtItsOwnAddressShowsItsDatabasesAgainWhenRePosted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            // MisNet's server link and 366's 添加数据库 (misServer.aspx?Sv=&SvDesc=) open it at its own address; 284's 移动 and
            // 053's 修改描述 submit its form again, with the AddFlag that its script sets.
            string link = Regex.Match(Site.Text(site.Get("/MisFrame/misNet.aspx")), "<a href=\"(MisServer.aspx\\?SV=127.0.0.1%2c1433&[^\"]*)\"").Groups[1].Value;
            foreach (string path in new[] { "/MisFrame/" + HttpUtility.HtmlDecode(link), "/MisFrame/misServer.aspx?Sv=127.0.0.1%2c1433&SvDesc=%e6%80%bb%e9%83%a8" })
            {
                string page = Site.Text(site.Get(path));
                StringAssert.Contains("document.getElementById(\"AddFlag\").value = 1;", page, path);
                HttpWebResponse r = site.PostBack(path, page, "AddFlag", "1");
                Assert.AreEqual(HttpStatusCode.OK, r.StatusCode, path);
                StringAssert.Contains(" db=\"quatatix\" ", Site.Text(r), path);
            }
        }
    }
}
