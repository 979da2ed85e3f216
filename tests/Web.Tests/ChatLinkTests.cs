using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// ChatNew/Link.aspx?Yid=&amp;Tid= (written), the talk link of 080's WebServiceEntrance and 003's OnlineService: the visitor
    /// asks the person online to a talk of two (064 SetChatPerson) and is sent on to 009's talk; the one asked finds it (018's GetMsgBox).
    /// </summary>
    [TestFixture]
    public class ChatLinkTests
    {
        [Test]
        public void AVisitorAsksSomeoneOnlineToATalkButNotSomeoneOffline()
        {
            var staff = new Site();
            staff.LoginAsAdmin();
            // online as the main frame makes one (041 manage.aspx's LoginIn)
            staff.Get("/MisFrame/manage.aspx").Close();
            staff.Ajax("MisFrame_Manage,WebCs", "LoginIn_gLPETotal", "[]");
            var guest = new Site();
            guest.Get("/ChatNew/WebServiceEntrance.aspx?type=XS").Close();
            string talk = Site.Follow("/ChatNew/Link.aspx?Yid=10000&Tid=10001", guest.Get("/ChatNew/Link.aspx?Yid=10000&Tid=10001"));
            StringAssert.IsMatch(@"^/ChatNew/chatPerson\.aspx\?r=\d+&t=10001&s=10000$", talk);
            StringAssert.Contains("与 <b id=\"TargetName\">系统管理员</b> 对话", Site.Text(guest.Get(talk)));
            StringAssert.Contains("已向对方发起过对话请求！", Site.Text(guest.Get("/ChatNew/Link.aspx?Yid=10000&Tid=10001")));
            const string server = "/ChatNew/Server.aspx?action=";
            StringAssert.StartsWith("1,10000,", Site.Text(staff.Get(server + "GetMsgBox&r=-1&u=10001")));
            string room = Site.Text(staff.Get(server + "AcceptChatPerson&r=-1&t=10000&s=10001"));
            StringAssert.Contains("?r=" + room + "&", talk);
            StringAssert.Contains("抱歉，对方暂时不在线，请留言！", Site.Text(guest.Get("/ChatNew/Link.aspx?Yid=10000&Tid=99999")));
        }
    }
}
