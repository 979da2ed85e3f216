using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// A talk of two in the new chat: 313's ChatNew/roomlist_online.aspx (018's frame, 149's tree) asks one (064 SetChatPerson);
    /// the one asked finds the request (GetMsgBox), accepts it, and 009's ChatNew/chatPerson.aspx carries what is said.
    /// </summary>
    [TestFixture]
    public class ChatPersonTests
    {
        [Test]
        public void ATalkAskedIsAcceptedAndCarriesWhatIsSaid()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("chat_ol(obj,10001)", Site.Text(site.Get("/ChatNew/roomlist_online.aspx")));
            const string server = "/ChatNew/Server.aspx?action=";
            // the guest (10000) asked by the administrator (10001)
            string asked = Site.Text(site.Get(server + "SetChatPerson&r=-1&t=10000&s=10001"));
            StringAssert.IsMatch(@"^1,\d+,10001$", asked);
            // asked again while the first waits: refused
            Assert.AreEqual("0", Site.Text(site.Get(server + "SetChatPerson&r=-1&t=10000&s=10001")).Substring(0, 1));
            StringAssert.StartsWith("1,10001,", Site.Text(site.Get(server + "GetMsgBox&r=-1&u=10000")));
            string room = Site.Text(site.Get(server + "AcceptChatPerson&r=-1&t=10001&s=10000"));
            StringAssert.Contains("3Hmis在线用户交流", Site.Text(site.Get("/ChatNew/chatPerson.aspx?r=" + room + "&t=10000&s=10001")));
            site.Ajax("ChatNew_chatPerson,WebCs", "postGenMsg", "[\"" + room + "\",\"x\",\"10000\",\"10001\",\"%E6%97%A9\"]");
            StringAssert.Contains("早", Site.Text(site.Get(server + "GetPersonMsg&r=" + room + "&t=10000&s=10001&chatCount=0")));
        }

        [Test]
        public void WhatIsSaidInATalkGoesUnderTheSessionsUserOnly()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var user = new Site();
            int uid = Data.Register("pw", out string login);
            user.Login(login, "pw");
            const string server = "/ChatNew/Server.aspx?action=";
            site.Get(server + "SetChatPerson&r=-1&t=" + uid + "&s=10001").Close();
            string room = Site.Text(user.Get(server + "AcceptChatPerson&r=-1&t=10001&s=" + uid));
            // the user's line as the administrator's is not taken; his own is
            user.Ajax("ChatNew_chatPerson,WebCs", "postGenMsg", "[\"" + room + "\",\"x\",\"" + uid + "\",\"10001\",\"%E6%97%A9\"]");
            StringAssert.DoesNotContain("早", Site.Text(site.Get(server + "GetPersonMsg&r=" + room + "&t=" + uid + "&s=10001&chatCount=0")));
            user.Ajax("ChatNew_chatPerson,WebCs", "postGenMsg", "[\"" + room + "\",\"x\",\"10001\",\"" + uid + "\",\"%E6%99%9A\"]");
            StringAssert.Contains("晚", Site.Text(site.Get(server + "GetPersonMsg&r=" + room + "&t=10001&s=" + uid + "&chatCount=0")));
        }
    }
}
