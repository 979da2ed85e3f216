using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>062 ChatNew/roomstyle_view.aspx?action=add|show&amp;r=, a room's style (057's 样式), which its room page (008) wears.</summary>
    [TestFixture]
    public class RoomStyleViewTests
    {
        [Test]
        public void AStyleAddedIsShownAndWornAndAnIncompleteOneRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string rooms = Site.Text(site.Get("/ChatNew/Server.aspx?action=RoomShowList&u=10001"));
            string mid = Regex.Match(rooms, "<div id=(\\d+) class=\"roomentran\"").Groups[1].Value;
            string path = "/ChatNew/roomstyle_view.aspx?action=add&r=" + mid;
            var fields = new NameValueCollection { { "stylename", "醒目" }, { "hid0", "黑体" }, { "hid1", "16" }, { "hid2", "#f00" }, { "hid3", "0" }, { "hid4", "1" }, { "hid5", "#fff" } };
            string add = Site.Text(site.Get(path));
            StringAssert.Contains("action=show&r=" + mid, Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1", fields)));
            StringAssert.Contains("红色", Site.Text(site.Get("/ChatNew/roomstyle_view.aspx?action=show&r=" + mid)));
            StringAssert.Contains("font-family:黑体", Site.Text(site.Get("/ChatNew/Chat.aspx?r=" + mid + "&u=10001")).Replace(" ", ""));
            // 修改 (upd) shows the room's style and 保存 makes the one changed the room's.
            string upd = "/ChatNew/roomstyle_view.aspx?action=upd&r=" + mid;
            fields["hid0"] = "隶书";
            site.PostBack(upd, Site.Text(site.Get(upd)), "__EVENTTARGET", "Button1", fields).Close();
            StringAssert.Contains("value=\"隶书\"", Site.Text(site.Get(upd)));
            StringAssert.Contains("font-family:隶书", Site.Text(site.Get("/ChatNew/Chat.aspx?r=" + mid + "&u=10001")).Replace(" ", ""));
            fields["stylename"] = "";
            StringAssert.Contains("请检查必填项的录入完整性", Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1", fields)));
        }
    }
}
