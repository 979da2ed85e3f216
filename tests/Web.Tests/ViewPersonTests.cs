using System.Collections.Specialized;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>218 QKSystem/ViewPerson.aspx?XUID= (251's 我的考勤, the 返回 of 334 and 121): a staff member's details, 154's links, his leave, trips and day plans.</summary>
    [TestFixture]
    public class ViewPersonTests
    {
        [Test]
        public void TheAttendanceHomeLeadsToMyAttendance()
        {
            var site = new Site();
            site.LoginAsAdmin();
            const string user = "/QKSystem/UserInfo.aspx?XUID=10001";
            site.PostBack(user, Site.Text(site.Get(user)), "Button1", "保存", new NameValueCollection
                { { "Mac", "00-0C-29-AA-BB-CC" }, { "WorkId", "A01" }, { "workType", "0" }, { "TextBox1", "2020-03-01" }, { "TextBox2", "5" }, { "UserType", "1" } }).Close();
            string link = Regex.Match(Site.Text(site.Get("/QKSystem/CheckinMain.aspx?XUID=10001")), "href=\"(ViewPerson\\.aspx[^\"]*)\"").Groups[1].Value;
            string page = Site.Text(site.Get("/QKSystem/" + HttpUtility.HtmlDecode(link)));
            StringAssert.Contains("姓名: <span id=\"UserCName\">系统管理员</span>", page);
            StringAssert.Contains("<span id=\"WorkId\">A01</span>", page);
            StringAssert.Contains("<span id=\"Mac\">00-0C-29-AA-BB-CC</span>", page);
            StringAssert.Contains("href=\"LeaveInfo.aspx?XUID=10001&Type=Leave\"", page);
        }

        [Test]
        public void AnAddressNotSetIsSaidSo()
        {
            int uid = Data.Register("pw", out string name);
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/QKSystem/ViewPerson.aspx?XUID=" + uid));
            StringAssert.Contains("<span id=\"UserCName\">用户" + name + "</span>", page);
            StringAssert.Contains("<span id=\"Mac\">[未设置]</span>", page);
        }
    }
}
