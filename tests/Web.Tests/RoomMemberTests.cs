using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>242 ChatNew/roommember.aspx?Mid= (057's 成员): a member added by 060's 添加 is listed, and 删除 (Ajax MembersDel) by the room's maker takes him out.</summary>
    [TestFixture]
    public class RoomMemberTests
    {
        [Test]
        public void TheMakerTakesAMemberOut()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "成员" + System.DateTime.Now.Ticks;
            site.Ajax("ChatNew_roominfo_view,WebCs", "Add", "[0,\"" + name + "\",\"2020-01-01 09:00\",\"2099-01-01 18:00\",1,1,0,\"\"]");
            string mid = Regex.Match(Site.Text(site.Get("/ChatNew/RoomList.aspx")), "<li id=(\\d+) [^>]*>[^<]*<img[^>]*>" + name).Groups[1].Value;
            int uid = Data.Register("pw", out string login);
            string add = "/ChatNew/roommember_add.aspx?Mid=" + mid;
            site.PostBack(add, Site.Text(site.Get(add)), "__EVENTTARGET", "Button1", new NameValueCollection { { "ckb", uid.ToString() } }).Close();
            string members = "/ChatNew/roommember.aspx?Mid=" + mid;
            StringAssert.Contains("用户" + login, Site.Text(site.Get(members)));
            site.Ajax("Chat_roommember,WebCs", "MembersDel", "[" + mid + "," + uid + "]");
            StringAssert.DoesNotContain("用户" + login, Site.Text(site.Get(members)));
        }
    }
}
