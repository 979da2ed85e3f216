using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// ChatNew/Link.aspx?Yid=&amp;Tid=&amp;type= (written), the talk link of 080's WebServiceEntrance and 003's OnlineService: each
    /// visitor asks the person online to a talk of two in 064's visitors' room (销售 -2, 技术支持 -3) under his own name ws-uid-NNN
    /// and is sent on to 009's talk; the one asked finds each request (018's GetMsgBox), and each line reaches its own talk.
    /// </summary>
    [TestFixture]
    public class ChatLinkTests
    {
        [Test]
        public void VisitorsTalkWithOnePersonOnlineEachInHisOwnTalkButNotWithSomeoneOffline()
        {
            var staff = AdminOnline();
            // in 080's two groups (357's AddMembers)
            staff.Ajax("UserManager_Group,Web", "AddMembers", "[50044,50044,10001,\"\"]");
            staff.Ajax("UserManager_Group,Web", "AddMembers", "[50043,50043,10001,\"\"]");
            try
            {
                const string server = "/ChatNew/Server.aspx?action=";
                string[] types = { "XS", "XS", "JS" }, rooms = { "3Hmis在线销售咨询", "3Hmis在线销售咨询", "3Hmis在线技术支持" };
                var talks = new Match[3];
                Site guest = null;
                for (int i = 0; i < 3; i++)
                {
                    guest = new Site();
                    StringAssert.Contains("onclick=\"chat_ws_" + types[i].ToLower() + "(this)\"", Site.Text(guest.Get("/ChatNew/WebServiceEntrance.aspx?type=" + types[i])));
                    string link = "/ChatNew/Link.aspx?Yid=10000&Tid=10001&type=" + types[i];
                    string talk = Site.Follow(link, guest.Get(link));
                    talks[i] = Regex.Match(talk, @"^/ChatNew/chatPerson\.aspx\?r=(\d+)&t=10001&s=(ws-10000-\d{3})$");
                    Assert.IsTrue(talks[i].Success, talk);
                    StringAssert.Contains(rooms[i], Site.Text(guest.Get(talk)));
                    string room = talks[i].Groups[1].Value, name = talks[i].Groups[2].Value, r = types[i] == "XS" ? "-2" : "-3";
                    StringAssert.StartsWith("1," + name + ",", Site.Text(staff.Get(server + "GetMsgBox&r=" + r + "&u=10001")));
                    Assert.AreEqual(room, Site.Text(staff.Get(server + "AcceptChatPerson&r=" + r + "&t=" + name + "&s=10001")));
                    guest.Ajax("ChatNew_chatPerson,WebCs", "postGenMsg", "[\"" + room + "\",\"x\",\"10001\",\"" + name + "\",\"q" + i + "\"]");
                }
                // each line in its own talk, on both sides, after the later visitors' requests
                for (int i = 0; i < 3; i++)
                {
                    string room = talks[i].Groups[1].Value, name = talks[i].Groups[2].Value;
                    string seen = Site.Text(staff.Get(server + "GetPersonMsg&r=" + room + "&t=" + name + "&s=10001&chatCount=0"));
                    for (int j = 0; j < 3; j++) Assert.AreEqual(i == j, seen.Contains("q" + j), seen);
                    StringAssert.Contains("q" + i, Site.Text(staff.Get(server + "GetPersonMsg&r=" + room + "&t=10001&s=" + name + "&chatCount=0")));
                }
                StringAssert.Contains("抱歉，对方暂时不在线，请留言！", Site.Text(guest.Get("/ChatNew/Link.aspx?Yid=10000&Tid=99999&type=XS")));
            }
            finally
            {
                // the groups as they were (080's own test finds nobody online in them)
                staff.Ajax("UserManager_Group,Web", "DelMembers", "[50044,10001]");
                staff.Ajax("UserManager_Group,Web", "DelMembers", "[50043,10001]");
            }
        }

        [Test]
        public void AVisitorWithNoSessionWhoLeavesTheSalesRoomUnansweredIsSeenToHaveGone()
        {
            var staff = AdminOnline();
            // 003's OnlineService link, opened from another site's page: logged in here as the guest
            var guest = new Site();
            string link = "/ChatNew/Link.aspx?Yid=10000&Tid=10001&type=XS";
            Match talk = Regex.Match(Site.Follow(link, guest.Get(link)), @"^/ChatNew/chatPerson\.aspx\?r=(\d+)&t=10001&s=(ws-10000-\d{3})$");
            Assert.IsTrue(talk.Success);
            string room = talk.Groups[1].Value, name = talk.Groups[2].Value, server = "/ChatNew/Server.aspx?action=";
            // the talk's window closed before any answer (009's ExitChatPerson), then the request accepted in 018
            guest.Get(server + "ExitChatPerson&r=" + room + "&t=10001&s=" + name).Close();
            Assert.AreEqual(room, Site.Text(staff.Get(server + "AcceptChatPerson&r=-2&t=" + name + "&s=10001")));
            string seen = Site.Text(staff.Get(server + "GetPersonMsg&r=" + room + "&t=" + name + "&s=10001&chatCount=0"));
            StringAssert.Contains("发起请求，并进入", seen);
            StringAssert.Contains("】退出", seen);
        }

        /// <summary>The administrator logged in and online, as the main frame makes one (041 manage.aspx's LoginIn).</summary>
        static Site AdminOnline()
        {
            var staff = new Site();
            staff.LoginAsAdmin();
            staff.Get("/MisFrame/manage.aspx").Close();
            staff.Ajax("MisFrame_Manage,WebCs", "LoginIn_gLPETotal", "[]");
            return staff;
        }
    }
}
