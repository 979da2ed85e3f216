using System.Net;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// The error and login addresses that no part holds: 044's error.aspx (written), 003 loginCls's err.ashx?err=9 and
    /// login1.aspx, 332's login1.aspx (nginx.conf sends them to 025's err.aspx and 183's login.aspx).
    /// </summary>
    [TestFixture]
    public class ErrorPagesTests
    {
        [Test]
        public void TheServerPageWithNoUserSaysTheLoginHasExpired()
        {
            var site = new Site();
            string to = Site.Follow("/MisFrame/MisServer.aspx", site.Get("/MisFrame/MisServer.aspx"));
            Assert.AreEqual("/MisFrame/err.aspx?err=4", to);
            StringAssert.Contains("服务器被重置,或登录信息过期!", Site.Text(site.Get(to)));
        }

        [Test]
        public void AWrongCheckCodeShowsItsMessage()
        {
            var site = new Site();
            string to = Site.Follow("/web/err.ashx?err=9", site.Get("/web/err.ashx?err=9"));
            Assert.AreEqual("/MisFrame/err.aspx?err=9", to);
            StringAssert.Contains("<div id=\"meg\">验证码错误</div>", Site.Text(site.Get(to)));
        }

        [Test]
        public void NewFileWithNoLoginGoesToTheLogin()
        {
            var site = new Site();
            string to = Site.Follow("/File/mireMexAddFile.aspx?CID=1", site.Get("/File/mireMexAddFile.aspx?CID=1"));
            Assert.AreEqual("/File/login1.aspx", to);
            Assert.AreEqual("/MisFrame/login.aspx", Site.Follow(to, site.Get(to)));
        }
    }
}
