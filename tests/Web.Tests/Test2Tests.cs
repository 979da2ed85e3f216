using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>167 ProcessMail/test2.aspx, a test page: the user's BBS folder (ClsPub.cUserBBSID).</summary>
    [TestFixture]
    public class Test2Tests
    {
        [Test]
        public void ShowsTheBbsFolderOfTheUser()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.IsMatch("^<br>\\d+$", Site.Text(site.Get("/ProcessMail/test2.aspx")));
        }
    }
}
