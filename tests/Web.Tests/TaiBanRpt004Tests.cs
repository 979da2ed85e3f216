using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>122 TWInfoManagement/Print/TaiBanRpt004.aspx?CID=: a complaint case's handling and closing, to print.</summary>
    [TestFixture]
    public class TaiBanRpt004Tests
    {
        [Test]
        public void PrintsTheCaseAndItsClosing()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string text = Site.Text(site.Get("/TWInfoManagement/Print/TaiBanRpt004.aspx?CID=" + TaiBanRpt002Tests.Case(site)));
            StringAssert.Contains(">已结案</td>", text);
            StringAssert.Contains(">约谈&nbsp;</td>", text);
            StringAssert.Contains(">已付&nbsp;</td>", text);
            StringAssert.Contains(">同意&nbsp;</td>", text);
        }
    }
}
