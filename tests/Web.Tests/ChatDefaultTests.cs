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
            try
            {
                ManageTests.SetSysPara("MisAllCtrl", "0");
                ManageTests.SetSysPara("MisInfoBox", "0");
                ManageTests.SetSysPara("MisCommune", "1");
                StringAssert.Contains("src=\"../Chat/Default.aspx?SV=127.0.0.1,1433&amp;DB=quatatix&amp;CID=0\"", Site.Text(site.Get("/MisFrame/manage.aspx")));
            }
            finally
            {
                ManageTests.SetSysPara("MisAllCtrl", "1");
                ManageTests.SetSysPara("MisCommune", "0");
            }
            StringAssert.Contains("var ChaterUID = 10001, IsAdmin = true;", Site.Text(site.Get("/Chat/Default.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=0")));
        }
    }
}
