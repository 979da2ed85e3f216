using System.Data;
using Chat.ChatCls;
using NUnit.Framework;

namespace Chat.Tests
{
    /// <summary>A chat user made from the table of online users reads his own row once his UID is set.</summary>
    [TestFixture]
    public class ChatUserTests
    {
        [Test]
        public void FromTheOnlineUsers_TheRowOfTheUidSetIsRead()
        {
            var online = new DataTable();
            online.Columns.Add(ChatUser.Column_UID, typeof(int));
            online.Columns.Add(ChatUser.Column_NickName, typeof(string));
            online.Rows.Add(7, "zhang");
            online.Rows.Add(8, "li");

            var user = new ChatUser(online) { UserUID = 8 };
            Assert.AreEqual("li", user[ChatUser.Column_NickName]);
        }
    }
}
