using System.Collections.Specialized;
using System.Net;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 035 Chat/LimitUser.aspx, 075's 选择用户 dialog: users ticked in the list of all (142's tree) added to the room's users;
    /// one picked in the room's list (setUid: the row's user) removed by 删除>>.
    /// </summary>
    [TestFixture]
    public class LimitUserTests
    {
        [Test]
        public void UsersTickedAreAddedThenOnePickedIsRemoved()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int uid = Data.Register("pw", out string login);
            const string Path = "/Chat/LimitUser.aspx?Mid=0&action=add";
            string page = Site.Text(site.Get(Path));
            StringAssert.Contains("UserTree2_SearUser", page);
            string chosen = Site.Text(site.Get(Site.Follow(Path, site.PostBack(Path, page, "__EVENTTARGET", "Button1",
                new NameValueCollection { { "ckb", Data.Admin + "," + uid }, { "CName", "系统管理员,用户" + login } }))));
            StringAssert.Contains("Uid='" + Data.Admin + "'", chosen);
            // what setUid(tr) posts, read from the attributes that the picked row carries
            Match set = Regex.Match(chosen, "function setUid\\(tr\\) \\{ document.getElementById\\(\"UsrId\"\\).value = tr.getAttribute\\(\"(\\w+)\"\\); " +
                "document.getElementById\\(\"CName\"\\).value = tr.getAttribute\\(\"(\\w+)\"\\); \\}");
            Assert.IsTrue(set.Success);
            Match row = Regex.Match(chosen, "<tr [^>]*" + set.Groups[1].Value + "='(" + uid + ")' " + set.Groups[2].Value + "='([^']*)'");
            Assert.IsTrue(row.Success);
            string left = Site.Text(site.Get(Site.Follow(Path, site.PostBack(Path, chosen, "__EVENTTARGET", "Button2",
                new NameValueCollection { { "UsrId", row.Groups[1].Value }, { "CName", HttpUtility.HtmlDecode(row.Groups[2].Value) } }))));
            StringAssert.DoesNotContain("Uid='" + uid + "'", left);
            StringAssert.Contains("Uid='" + Data.Admin + "'", left);
        }

        [Test]
        public void RemoveWithNoUserChosenYetReloadsTheDialog()
        {
            var site = new Site();
            site.LoginAsAdmin();
            const string Path = "/Chat/LimitUser.aspx?Mid=0&action=add";
            HttpWebResponse r = site.PostBack(Path, Site.Text(site.Get(Path)), "__EVENTTARGET", "Button2");
            Assert.AreEqual(HttpStatusCode.Redirect, r.StatusCode);
            r.Close();
        }
    }
}
