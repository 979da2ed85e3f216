using System.Linq;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>019 Chat/Default.aspx, the old chat's page: the main frame's home page when MisCommune is its choice; what is said in a room reaches the others.</summary>
    [TestFixture]
    public class ChatDefaultTests
    {
        [Test]
        public void TheMainFrameOpensTheChatForTheAdministrator()
        {
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("MisAllCtrl", "0"))
            using (Data.SysPara("MisInfoBox", "0"))
            using (Data.SysPara("MisCommune", "1"))
                StringAssert.Contains("src=\"../Chat/Default.aspx?SV=127.0.0.1,1433&amp;DB=quatatix&amp;CID=0\"", Site.Text(site.Get("/MisFrame/manage.aspx")));
            StringAssert.Contains("var ChaterUID = 10001, IsAdmin = true;", Site.Text(site.Get("/Chat/Default.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=0")));
        }

        [Test]
        public void WhatIsSaidBetweenTwoPollsAllReachesTheOther()
        {
            var admin = new Site();
            admin.LoginAsAdmin();
            int room = UpdateRoomTests.Add(admin, UpdateRoomTests.Name());
            // the page's refresh() reads the room's message wall (065 GetLogInMessage) and shows the lines after those it has
            StringAssert.IsMatch("function refresh\\(\\) \\{[^}]*ask\\(\"action=GetLogInMessage&", Site.Text(admin.Get("/Chat/Default.aspx")));
            string poll = "/Chat/Server.aspx?action=GetLogInMessage&RoomID=" + room + "&ChaterUID=" + Data.Admin + "&RoomNAME=r";
            admin.Get("/Chat/Server.aspx?action=GetLogin&RoomID=" + room).Close();
            int shown = Regex.Matches(Site.Text(admin.Get(poll)), "<li ").Count;
            Data.Register("pw", out string login);
            var other = new Site();
            other.Login(login, "pw");
            other.Get("/Chat/Server.aspx?action=GetLogin&RoomID=" + room).Close();
            ChatServerTests.Say(other, room, "来了");
            ChatServerTests.Say(other, room, "再说一句");
            string[] lines = Regex.Split(Site.Text(admin.Get(poll)), "(?=<li )").Skip(1 + shown).ToArray();
            Assert.AreEqual(3, lines.Length);
            StringAssert.Contains("用户" + login + "</font>进入了", lines[0]);
            StringAssert.Contains("用户" + login + "</font>:来了", lines[1]);
            StringAssert.Contains("用户" + login + "</font>:再说一句", lines[2]);
        }
    }
}
