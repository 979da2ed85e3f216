using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>065 Chat/Server.aspx, the old chat's server that 019's page asks: entering a room, speaking, reading, leaving.</summary>
    [TestFixture]
    public class ChatServerTests
    {
        internal static string Say(Site site, int room, string text) => Site.Text(site.Post("/Chat/Server.aspx?action=AddGeneralMessage", new NameValueCollection
            { { "RoomID", room.ToString() }, { "RoomName", "r" }, { "TargetUID", "0" }, { "IsWhisper", "false" }, { "Message", text } }));

        [Test]
        public void WhatIsSaidInARoomIsReadBackUntilTheClientHasIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = UpdateRoomTests.Name();
            int room = UpdateRoomTests.Add(site, name);
            StringAssert.StartsWith("1|", Site.Text(site.Get("/Chat/Server.aspx?action=GetLogin&RoomID=" + room)));
            StringAssert.Contains(name + "(<span id=\"roomspan" + room + "\">1</span>)", Site.Text(site.Get("/Chat/Server.aspx?action=GetRoomList")));
            string said = Say(site, room, "你好 <b>");
            StringAssert.Contains("系统管理员</font>:你好 &lt;b&gt;", said);
            string sid = System.Text.RegularExpressions.Regex.Match(said, "sid=\"(\\d+)\"").Groups[1].Value;
            StringAssert.Contains("进入了", Site.Text(site.Get("/Chat/Server.aspx?action=GetLogInMessage&RoomID=" + room + "&ChaterUID=10001&RoomNAME=r")));
            string last = "/Chat/Server.aspx?action=GetLastMessage&RoomID=" + room + "&ChaterUID=10001&TargetUID=0&IsWhisper=false&ClientMsgID=";
            StringAssert.Contains("sid=\"" + sid + "\"", Site.Text(site.Get(last + "0")));
            Assert.AreEqual("", Site.Text(site.Get(last + (long.Parse(sid) + 10001))));
            StringAssert.Contains("uid=\"10001\"", Site.Text(site.Get("/Chat/Server.aspx?action=GetUserList1&RoomID=" + room + "&ChaterUID=10001&maxMemberId=0&membersCount=0")));
            site.Get("/Chat/Server.aspx?action=GetLogout&RoomID=" + room).Close();
            StringAssert.Contains(name + "(<span id=\"roomspan" + room + "\">0</span>)", Site.Text(site.Get("/Chat/Server.aspx?action=GetRoomList")));
        }
    }
}
