using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>019 Chat/Default.aspx, the old chat's page: the main frame's home page when MisCommune is its choice.</summary>
    [TestFixture]
    public class ChatDefaultTests
    {
        [Test]
        public void TheMainFrameOpensTheChatForTheAdministrator()
        {
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("MisAllCtrl", "0"))
            using (Data.SysPara("MisInfoBox", "0"))
            using (Data.SysPara("MisCommune", "1"))
                StringAssert.Contains("src=\"../Chat/Default.aspx?SV=127.0.0.1,1433&amp;DB=quatatix&amp;CID=0\"", Site.Text(site.Get("/MisFrame/manage.aspx")));
            StringAssert.Contains("var ChaterUID = 10001, IsAdmin = true;", Site.Text(site.Get("/Chat/Default.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=0")));
        }
    }
}
