using System.Net;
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
    }
}
