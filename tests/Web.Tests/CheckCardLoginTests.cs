using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>037 CheckCard/login.aspx, the check-card module's login (its data, in an Access file through OleDb, can't be read under Mono).</summary>
    [TestFixture]
    public class CheckCardLoginTests
    {
        [Test]
        public void TheLoginFormIsShownUnderTheSpellingItsPagesLink()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/CheckCard/Login.aspx"));
            StringAssert.Contains("name=\"Text1\"", page);
            StringAssert.Contains("type=\"password\"", page);
            StringAssert.Contains("name=\"Checkbox1\"", page);
        }
    }
}
