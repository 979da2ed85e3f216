using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>180 Chat/MessageList.aspx?Mid=, all that was said in a room (005's 聊天记录).</summary>
    [TestFixture]
    public class MessageListTests
    {
        [Test]
        public void ListsWhatWasSaidInTheRoom()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int room = UpdateRoomTests.Add(site, UpdateRoomTests.Name());
            site.Get("/Chat/Server.aspx?action=GetLogin&RoomID=" + room).Close();
            foreach (string text in new[] { "第一句", "第二句" })
                site.Post("/Chat/Server.aspx?action=AddGeneralMessage", new NameValueCollection
                    { { "RoomID", room.ToString() }, { "RoomName", "r" }, { "TargetUID", "0" }, { "IsWhisper", "false" }, { "Message", text } }).Close();
            string page = Site.Text(site.Get("/Chat/MessageList.aspx?Mid=" + room));
            StringAssert.IsMatch("<td>系统管理员</td><td>&nbsp;</td><td>第一句</td>[\\s\\S]*<td>第二句</td>", page);
            site.Get("/Chat/Server.aspx?action=GetLogout&RoomID=" + room).Close();
        }
    }
}
