using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>342 Control/UserTree/Default.aspx: the test page of the user trees (248's two, 142's one).</summary>
    [TestFixture]
    public class UserTreeDefaultTests
    {
        [Test]
        public void TheTreesAreShown()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/Control/UserTree/Default.aspx"));
            StringAssert.Contains("UserGTree1.All();", page);
            StringAssert.Contains("UserGTree2.All();", page);
            StringAssert.Contains("UserTree1_SearUser", page);
        }
    }
}
