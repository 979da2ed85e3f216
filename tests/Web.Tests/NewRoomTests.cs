using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 221's 新建会议: 058's form of a new room (roominfo_view.aspx?r=-1) saved with its own defaults stores an open room,
    /// which 018's room list shows and its maker enters.
    /// </summary>
    [TestFixture]
    public class NewRoomTests
    {
        [Test]
        public void ANewRoomSavedAsItComesIsListedAndEntered()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string form = Site.Text(site.Get("/ChatNew/roominfo_view.aspx?r=-1"));
            string Box(string name) { return Regex.IsMatch(form, "<input type=\"checkbox\" id=\"cb_" + name + "\" checked") ? "1" : "0"; }
            string name = "例会" + System.DateTime.Now.Ticks;
            site.Ajax("ChatNew_roominfo_view,WebCs", "Add", "[0,\"" + name + "\",\"2020-01-01 \",\"2099-01-01 \"," + Box("IsEnable") + "," + Box("IsSecrets") + "," + Box("AllowAnyOne") + ",\"\"]");
            string rooms = Site.Text(site.Get("/ChatNew/Server.aspx?action=RoomShowList&u=10001"));
            string mid = Regex.Match(rooms, "<div id=(\\d+) class=\"roomentran\"[^>]*><div[^>]*></div><div class=\"mn_div\">" + name).Groups[1].Value;
            Assert.AreNotEqual("", mid, rooms);
            Assert.AreEqual("1", Site.Text(site.Get("/ChatNew/Server.aspx?action=LoginRoom&r=" + mid + "&uid=10001&ucname=" + System.Uri.EscapeDataString("系统管理员"))));
        }
    }
}
