using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// The new chat's rooms: 221's ChatNew/RoomList.aspx 新建会议 shows 057's header (roominfo_head.aspx?r=-1) over 058's
    /// roominfo_view.aspx, whose Ajax Add makes the room; it is then listed, and its header and details show it.
    /// </summary>
    [TestFixture]
    public class RoomInfoViewTests
    {
        [Test]
        public void ARoomMadeIsListedAndShown()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("roominfo_head.aspx?r=-1", Site.Text(site.Get("/ChatNew/RoomList.aspx")));
            StringAssert.Contains("新建会议", Site.Text(site.Get("/ChatNew/roominfo_head.aspx?r=-1")));
            string name = "周会" + System.DateTime.Now.Ticks;
            site.Ajax("ChatNew_roominfo_view,WebCs", "Add", "[0,\"" + name + "\",\"2020-01-01 09:00\",\"2099-01-01 18:00\",1,1,0,\"每周\"]");
            string list = Site.Text(site.Get("/ChatNew/RoomList.aspx"));
            string mid = Regex.Match(list, "<li id=(\\d+) class=\"Mname1\"[^>]*>[^<]*<img[^>]*>" + name).Groups[1].Value;
            Assert.AreNotEqual("", mid);
            StringAssert.Contains(name, Site.Text(site.Get("/ChatNew/roominfo_head.aspx?r=" + mid)));
            string view = Site.Text(site.Get("/ChatNew/roominfo_view.aspx?r=" + mid));
            StringAssert.Contains("<span id=\"span_IsSecrets\">是</span>", view);
            StringAssert.Contains("2099-01-01 18:00", view);
            // a secret room is listed to its maker only: the guest of the entry's list doesn't see it
            StringAssert.Contains(name, Site.Text(site.Get("/ChatNew/Server.aspx?action=RoomShowList&u=10001")));
            StringAssert.DoesNotContain(name, Site.Text(site.Get("/ChatNew/Server.aspx?action=RoomShowList&u=10000")));
        }

        [Test]
        public void AFileWithACommaInItsSubjectIsShown()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "纪要" + System.DateTime.Now.Ticks;
            long file = Data.AddFile(System.Convert.ToInt64(Data.AddCategory(0, "类" + name, "").Rows[0]["ID"]), name + ",第一期");
            site.Ajax("ChatNew_roominfo_view,WebCs", "Add", "[" + file + ",\"" + name + "\",\"2020-01-01 09:00\",\"2099-01-01 18:00\",1,0,0,\"\"]");
            string mid = Regex.Match(Site.Text(site.Get("/ChatNew/RoomList.aspx")), "<li id=(\\d+) [^>]*>[^<]*<img[^>]*>" + name).Groups[1].Value;
            StringAssert.IsMatch("<span id=\"span_filepath\">[^<]*" + name + ",第一期.html</span>", Site.Text(site.Get("/ChatNew/roominfo_view.aspx?r=" + mid)));
        }

        [Test]
        public void ARoomsFileIsClearedByItsMakerOnly()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "清档" + System.DateTime.Now.Ticks;
            long file = Data.AddFile(0, name);
            site.Ajax("ChatNew_roominfo_view,WebCs", "Add", "[" + file + ",\"" + name + "\",\"2020-01-01 09:00\",\"2099-01-01 18:00\",1,0,0,\"\"]");
            string mid = Regex.Match(Site.Text(site.Get("/ChatNew/RoomList.aspx")), "<li id=(\\d+) [^>]*>[^<]*<img[^>]*>" + name).Groups[1].Value;
            var user = new Site();
            Data.Register("pw", out string login);
            user.Login(login, "pw");
            user.Ajax("ChatNew_roominfo_head,WebCs", "ClearGdls", "[" + file + "," + mid + "]");
            StringAssert.StartsWith("{\"value\":" + file + ",", site.Ajax("ChatNew_roominfo_head,WebCs", "RoomInfoCID", "[" + mid + "]"));
            site.Ajax("ChatNew_roominfo_head,WebCs", "ClearGdls", "[" + file + "," + mid + "]");
            StringAssert.StartsWith("{\"value\":0,", site.Ajax("ChatNew_roominfo_head,WebCs", "RoomInfoCID", "[" + mid + "]"));
        }
    }
}
