using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// The new chat: 018's entry ChatNew/js/Default.aspx (linked by the old chat's page) lists the rooms through
    /// 064's ChatNew/Server.aspx; a room entered (LoginRoom) opens 008's ChatNew/Chat.aspx, where what is said
    /// (PostMsg) comes back by GetMsg.
    /// </summary>
    [TestFixture]
    public class ChatNewServerTests
    {
        [Test]
        public void ARoomIsEnteredAndWhatIsSaidComesBack()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("../ChatNew/js/Default.aspx", Site.Text(site.Get("/Chat/Default.aspx")));
            string entry = Site.Text(site.Get("/ChatNew/js/Default.aspx"));
            string uid = Regex.Match(entry, "var uid = \"(\\d+)\"").Groups[1].Value;
            string rooms = Site.Text(site.Get("/ChatNew/Server.aspx?action=RoomShowList&u=" + uid));
            // The first room: on a first start the engine's own 天天咖啡室, else one the old chat made.
            Match room = Regex.Match(rooms, "<div id=(\\d+) class=\"roomentran\"[^>]*><div class=\"mlo_div\"></div><div class=\"mn_div\">([^<]+)</div>");
            Assert.IsTrue(room.Success, rooms);
            string mid = room.Groups[1].Value, name = room.Groups[2].Value;
            Assert.AreEqual("1", Site.Text(site.Get("/ChatNew/Server.aspx?action=LoginRoom&r=" + mid + "&uid=" + uid + "&ucname=admin")));
            StringAssert.Contains(name, Site.Text(site.Get("/ChatNew/Chat.aspx?r=" + mid + "&u=" + uid)));
            site.Get("/ChatNew/Server.aspx?action=PostMsg&r=" + mid + "&u=" + uid + "&rn=x&t=%25E4%25BD%25A0%25E5%25A5%25BD&ran=1").Close();
            StringAssert.Contains("你好", Site.Text(site.Get("/ChatNew/Server.aspx?action=GetMsg&r=" + mid + "&u=" + uid + "&chatCount=0")));
            // nothing said, nothing recorded
            Assert.AreEqual("", Site.Text(site.Get("/ChatNew/Server.aspx?action=PostMsg&r=" + mid + "&u=" + uid + "&rn=x&t=&ran=2")));
            // 221's room list of their maker, 242's members (the one who entered)
            StringAssert.Contains(name, Site.Text(site.Get("/ChatNew/RoomList.aspx")));
            StringAssert.Contains("系统管理员", Site.Text(site.Get("/ChatNew/roommember.aspx?Mid=" + mid)));
            // the room's records (GETTJ)
            StringAssert.Contains("你好</div>", Site.Text(site.Get("/ChatNew/Server.aspx?action=GetRecord&r=" + mid + "&pageId=0&type=group&view=general")));
        }

        [Test]
        public void ARoomIsDeletedByItsMakerOnly()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "删会" + System.DateTime.Now.Ticks;
            site.Ajax("ChatNew_roominfo_view,WebCs", "Add", "[0,\"" + name + "\",\"2020-01-01 09:00\",\"2020-01-02 18:00\",1,0,0,\"\"]");
            string mid = Regex.Match(Site.Text(site.Get("/ChatNew/RoomList.aspx")), "<li id=(\\d+) [^>]*>[^<]*<img[^>]*>" + name).Groups[1].Value;
            var user = new Site();
            Data.Register("pw", out string login);
            user.Login(login, "pw");
            user.Get("/ChatNew/Server.aspx?action=DelRoom&r=" + mid).Close();
            StringAssert.Contains(name, Site.Text(site.Get("/ChatNew/RoomList.aspx")));
            site.Get("/ChatNew/Server.aspx?action=DelRoom&r=" + mid).Close();
            StringAssert.DoesNotContain(name, Site.Text(site.Get("/ChatNew/RoomList.aspx")));
        }

        [Test]
        public void ARoomsRecordsAreManagedByItsMakerOnly()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "记录" + System.DateTime.Now.Ticks;
            site.Ajax("ChatNew_roominfo_view,WebCs", "Add", "[0,\"" + name + "\",\"2020-01-01 09:00\",\"2099-01-02 18:00\",1,0,0,\"\"]");
            string mid = Regex.Match(Site.Text(site.Get("/ChatNew/RoomList.aspx")), "<li id=(\\d+) [^>]*>[^<]*<img[^>]*>" + name).Groups[1].Value;
            Assert.AreEqual("1", Site.Text(site.Get("/ChatNew/Server.aspx?action=LoginRoom&r=" + mid + "&uid=10001&ucname=admin")));
            site.Get("/ChatNew/Server.aspx?action=PostMsg&r=" + mid + "&u=10001&rn=x&t=%25E4%25BD%25A0%25E5%25A5%25BD&ran=1").Close();
            string records = "/ChatNew/Server.aspx?action=GetRecord&r=" + mid + "&pageId=0&type=group&view=admin";
            var user = new Site();
            Data.Register("pw", out string login);
            user.Login(login, "pw");
            StringAssert.DoesNotContain("你好", Site.Text(user.Get(records)));
            StringAssert.Contains("你好", Site.Text(site.Get(records)));
        }

        [Test]
        public void WhatIsSaidInARoomGoesUnderTheSessionsUserOnly()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "发言" + System.DateTime.Now.Ticks;
            site.Ajax("ChatNew_roominfo_view,WebCs", "Add", "[0,\"" + name + "\",\"2020-01-01 09:00\",\"2099-01-02 18:00\",1,0,0,\"\"]");
            string mid = Regex.Match(Site.Text(site.Get("/ChatNew/RoomList.aspx")), "<li id=(\\d+) [^>]*>[^<]*<img[^>]*>" + name).Groups[1].Value;
            Assert.AreEqual("1", Site.Text(site.Get("/ChatNew/Server.aspx?action=LoginRoom&r=" + mid + "&uid=10001&ucname=admin")));
            var user = new Site();
            Data.Register("pw", out string login);
            user.Login(login, "pw");
            // the user's line as the administrator's is not taken
            user.Get("/ChatNew/Server.aspx?action=PostMsg&r=" + mid + "&u=10001&rn=x&t=%25E6%2597%25A9&ran=1").Close();
            user.Ajax("ChatNew_Chat,WebCs", "postGenMsg", "[\"10001\"," + mid + ",\"x\",\"%E6%97%A9\"]");
            StringAssert.DoesNotContain("早", Site.Text(site.Get("/ChatNew/Server.aspx?action=GetRecord&r=" + mid + "&pageId=0&type=group&view=general")));
        }

        [Test]
        public void ARoomNumberedAbove32767IsEntered()
        {
            var site = new Site();
            site.LoginAsAdmin();
            FileEditTests.Sql("insert into MRoom (MID, CID, MName, IsEnable, AllowAnyone, MUID) values (40000, 0, '大号会议', 1, 0, 10001)");
            try
            {
                Assert.AreEqual("1", Site.Text(site.Get("/ChatNew/Server.aspx?action=LoginRoom&r=40000&uid=10001&ucname=admin")));
            }
            finally
            {
                // the rooms made later keep their numbers
                FileEditTests.Sql("delete from MRoom where MID = 40000");
                FileEditTests.Sql("update sqlite_sequence set seq = (select coalesce(max(MID), 0) from MRoom) where name = 'MRoom'");
            }
        }
    }
}
