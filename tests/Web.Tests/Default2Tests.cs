using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>119 Text/Default2.aspx, a test page: the session's role account (ClsPub.RoleUsr).</summary>
    [TestFixture]
    public class Default2Tests
    {
        [Test]
        public void ShowsTheRoleAccountOfTheLogin()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.IsMatch("^Role_Usr=\\S+$", Site.Text(site.Get("/Text/Default2.aspx")));
        }
    }
}
