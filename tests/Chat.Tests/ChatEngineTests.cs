using System.Linq;
using System.Text.RegularExpressions;
using Chat.ChatNew;
using Chat.ChatNew.ChatEngine;
using NUnit.Framework;

namespace Chat.Tests
{
    /// <summary>
    /// The in-memory chat engine behind the meeting room pages (Global.Engine): who is online in
    /// which room, the room's message list as each reader sees it, and private chat requests.
    /// </summary>
    [TestFixture]
    public class ChatEngineTests
    {
        private static int Read(IChatEngine engine, int room, int reader)
        {
            engine.room = room;
            engine.muid = reader;
            return engine.RoomChatCount;
        }

        [Test]
        public void RoomChat_JoinedUsersTalk_EachReaderSeesOwnAndOthersLinesEncoded()
        {
            IChatEngine engine = new ChatEngine();
            engine.AddUser("7", "张三", 1);
            engine.AddUser("8", "<b>李四</b>", 1);
            engine.AddUser("9", "王五", 2);
            engine.AddText("7", "hello", 1, "2024-05-01 10:20:30");
            engine.AddText("8", "a<b", 1, "2024-05-01 10:21:00");
            engine.AddText("5", "not in the room", 1, "2024-05-01 10:22:00");

            Assert.AreEqual(4, Read(engine, 1, 7));
            Assert.That(engine.roomChat[0], Does.StartWith("<dt class=servermsg>【张三】进入会议"));
            Assert.AreEqual("<dt class=usermsg_sf>【张三】10:20:30</dt><dd>hello</dd>", engine.roomChat[2]);
            Assert.AreEqual("<dt class=usermsg_ot>【&lt;b&gt;李四&lt;/b&gt;】10:21:00</dt><dd>a&lt;b</dd>", engine.roomChat[3]);

            // A reader that has shown two lines gets only the rest.
            engine.recordNum = 2;
            Assert.AreEqual(engine.roomChat[2] + engine.roomChat[3], engine.BufferText);

            Assert.AreEqual(1, Read(engine, 2, 9));
            Assert.AreEqual(2, engine.RoomUsersCount(1));
            engine.room = 1;
            string[] listed = Regex.Matches(engine.UserList, "<li id=(\\d+) ").Cast<Match>().Select(m => m.Groups[1].Value).ToArray();
            CollectionAssert.AreEqual(new[] { "7", "8" }, listed);
        }

        [Test]
        public void ExitRoom_NoticeGoesToTheRoomLeft_AndTheUserStopsCounting()
        {
            IChatEngine engine = new ChatEngine();
            engine.AddUser("7", "张三", 1);
            engine.AddUser("8", "李四", 1);
            engine.AddUser("9", "王五", 2);
            // The engine is shared: the last poll left room 2 in it.
            Read(engine, 2, 9);

            engine.ExitRoom(1, "1,8");
            engine.AddText("8", "after leaving", 1, "2024-05-01 10:30:00");

            Assert.AreEqual(1, engine.RoomUsersCount(1));
            Assert.IsFalse(engine.PingExists("1,8"));
            Assert.AreEqual(3, Read(engine, 1, 7));
            Assert.That(engine.roomChat[2], Does.StartWith("<dt class=servermsg>【李四】退出会议"));
            Assert.AreEqual(1, Read(engine, 2, 9));
        }

        [Test]
        public void Messages_WithHash_AreShownWholeWithTheirTime()
        {
            IChatEngine engine = new ChatEngine();
            engine.AddUser("7", "张三", 1);
            engine.AddText("7", "<font color=#ff0000>#1</font>", 1, "2024-05-01 10:20:30");
            Read(engine, 1, 7);
            Assert.AreEqual("<dt class=usermsg_sf>【张三】10:20:30</dt><dd>&lt;font color=#ff0000&gt;#1&lt;/font&gt;</dd>", engine.roomChat[1]);

            engine.LoginChatPerson("1", "8", "7", "张三", "set");
            engine.AddPersonText("1", "8", "7", "a#b", "2024-05-01 09:00:00");
            Assert.AreEqual(2, engine.RoomPensonChatCount("1", "7", "8"));
            Assert.AreEqual("<dt class=usermsg_ot>【张三】09:00:00</dt><dd>a#b</dd>", engine.roomChat[1]);
        }

        [Test]
        public void PrivateChat_RequestIsSeenByTargetUntilAnswered_ThenBothSeeTheTalk()
        {
            IChatEngine engine = new ChatEngine();
            engine.AddUser("7", "张三", 1);

            // 张三 (7) asks 李四 (8) in meeting 1.
            engine.SetChatMsg("1", "8", "7", "");
            Assert.IsTrue(engine.ChatPersonExists("1", "8", "7", ""));
            Assert.AreEqual("1,7,张三", engine.MsgBox("1", "8", ""));
            Assert.AreEqual("0,0,0", engine.MsgMusic("8"));

            // 李四 answers: his own call names himself as sender.
            engine.RemoveChatMsg("1", "7", "8", "");
            Assert.IsFalse(engine.ChatPersonExists("1", "8", "7", ""));
            Assert.AreEqual("0,abc", engine.MsgBox("1", "8", ""));

            engine.LoginChatPerson("1", "8", "7", "张三", "set");
            engine.AddPersonText("1", "8", "7", "hi", "2024-05-01 09:00:00");
            // 李四 reads the talk with 张三.
            Assert.AreEqual(2, engine.RoomPensonChatCount("1", "7", "8"));
            engine.recordNum = 1;
            Assert.AreEqual("<dt class=usermsg_ot>【张三】09:00:00</dt><dd>hi</dd>", engine.PersonBufferText);
            Assert.AreEqual("other", engine.lastRecord);
            // A request sent from the desktop client rings there, not in the web box.
            engine.SetChatMsg("1", "8", "7", "mireMexOnline");
            Assert.AreEqual("1,1,7", engine.MsgMusic("8"));
        }
    }
}
