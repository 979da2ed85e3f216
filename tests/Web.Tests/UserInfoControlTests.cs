using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>085 QKSystem/UserInfoControl.ascx, the user's panel at the top of DateInfo_Edit.aspx.</summary>
    [TestFixture]
    public class UserInfoControlTests
    {
        [Test]
        public void ThePanelShowsTheUsersSettings()
        {
            int uid = Data.Register("pw", out string name);
            var site = new Site();
            site.LoginAsAdmin();
            string edit = "/QKSystem/DateInfo_Edit.aspx?XUID=" + uid;
            StringAssert.Contains(">[未设置]</span>", Site.Text(site.Get(edit)));
            string path = "/QKSystem/UserInfo.aspx?XUID=" + uid;
            site.PostBack(path, Site.Text(site.Get(path)), "Button1", "保存", new NameValueCollection { { "Mac", "AA-BB" }, { "WorkId", "W007" }, { "workType", "0" }, { "UserType", "0" } }).Close();
            string page = Site.Text(site.Get(edit));
            StringAssert.Contains(">用户" + name + "</span>", page);
            StringAssert.Contains(">W007</span>", page);
            StringAssert.Contains(">AA-BB</span>", page);
        }
    }
}
