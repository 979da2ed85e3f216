using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>035 Chat/LimitUser.aspx, 075's 选择用户 dialog: users ticked in the list of all (142's tree) added to the room's users, one removed.</summary>
    [TestFixture]
    public class LimitUserTests
    {
        [Test]
        public void AUserTickedIsAddedThenRemoved()
        {
            var site = new Site();
            site.LoginAsAdmin();
            const string Path = "/Chat/LimitUser.aspx?Mid=0&action=add";
            string page = Site.Text(site.Get(Path));
            StringAssert.Contains("UserTree2_SearUser", page);
            string chosen = Site.Text(site.Get(Site.Follow(Path, site.PostBack(Path, page, "__EVENTTARGET", "Button1",
                new NameValueCollection { { "ckb", Data.Admin.ToString() }, { "CName", "系统管理员" } }))));
            StringAssert.Contains("Uid='" + Data.Admin + "'", chosen);
            string left = Site.Text(site.Get(Site.Follow(Path, site.PostBack(Path, chosen, "__EVENTTARGET", "Button2",
                new NameValueCollection { { "UsrId", Data.Admin.ToString() }, { "CName", "系统管理员" } }))));
            StringAssert.DoesNotContain("Uid='" + Data.Admin + "'", left);
        }
    }
}
