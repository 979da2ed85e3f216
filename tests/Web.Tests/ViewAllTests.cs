using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>QKSystem/ViewAll.aspx?XUID=0, the 返回 of 104, 121 and 334 for XUID 0: 138's ViewGroup.aspx of group 0, the groups in no group.</summary>
    [TestFixture]
    public class ViewAllTests
    {
        [Test]
        public void ShowsTheTopGroups()
        {
            int group = Data.AddGroup("顶组" + System.Guid.NewGuid().ToString("N").Substring(0, 8));
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/QKSystem/ViewAll.aspx?XUID=0"));
            StringAssert.Contains("<a href=\"ViewPerson.aspx?XUID=" + group + "\">", page);
            StringAssert.Contains("href=\"Month.aspx\"", page);
        }
    }
}
