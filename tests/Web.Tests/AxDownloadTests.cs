using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>090 MisFrame/axdownload.aspx?ty=: the prompt to install the desktop tool, its reason by ty.</summary>
    [TestFixture]
    public class AxDownloadTests
    {
        [Test]
        public void TheReasonFollowsTy()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("桌面工具 - 请确认是否有安装和启用活动控件", Site.Text(site.Get("/MisFrame/axdownload.aspx?ty=Print")));
            StringAssert.Contains("桌面工具 - 检测到服务器有最新桌面工具下载", Site.Text(site.Get("/MisFrame/axdownload.aspx?ty=new")));
            StringAssert.Contains("<span id=\"SPAN1\">桌面工具</span>", Site.Text(site.Get("/MisFrame/axdownload.aspx?ty=other")));
        }
    }
}
