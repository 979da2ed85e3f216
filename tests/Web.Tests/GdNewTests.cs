using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 054 ChatNew/room/gd_new.aspx?r= (057's 追加归档): a filed room's entry given its members and news as extras (Ajax addExt);
    /// 059 ChatNew/roommail.aspx?r= (242's 邮件): a notice of the filed room sent to the members ticked. A room not filed: both refuse.
    /// </summary>
    [TestFixture]
    public class GdNewTests
    {
        [Test]
        public void AFiledRoomTakesExtrasAndSendsItsNotice()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "评审" + System.DateTime.Now.Ticks;
            site.Ajax("ChatNew_roominfo_view,WebCs", "Add", "[0,\"" + name + "\",\"2020-01-01 09:00\",\"2099-01-01 18:00\",1,0,0,\"\"]");
            string mid = Regex.Match(Site.Text(site.Get("/ChatNew/RoomList.aspx")), "<li id=(\\d+) [^>]*>[^<]*<img[^>]*>" + name).Groups[1].Value;
            StringAssert.Contains("未设置对应文件！", Site.Text(site.Get("/ChatNew/room/gd_new.aspx?r=" + mid)));
            StringAssert.Contains("未设置对应文件！", Site.Text(site.Get("/ChatNew/roommail.aspx?r=" + mid)));
            // filed by 123 into an archive category
            long archive = System.Convert.ToInt64(Data.AddCategory(0, "档案" + name, "", suffix: "#Archive").Rows[0]["ID"]);
            string gd = "/ChatNew/room_gd.aspx?r=" + mid;
            site.PostBack(gd, Site.Text(site.Get(gd)), "but_confirmgd", "归档", new NameValueCollection { { "Txet_StartDate", "2020-01-01" }, { "Txet_EndDate", "2099-01-01" }, { "Text_PID", archive.ToString() } }).Close();
            string hid = Regex.Match(Site.Text(site.Get("/ChatNew/room/gd_new.aspx?r=" + mid)), "<input[^>]*\"hid_cid\"[^>]*>").Value;
            string cid = Regex.Match(hid, "value=\"(\\d+)\"").Groups[1].Value;
            StringAssert.IsMatch("\"value\":\\d+|^\\{?\\s*\\d+", site.Ajax("ChatNew_room_gd_new,WebCs", "addExt", "[" + cid + "," + mid + ",\"\",\"\",\"members\"]"));
            // the notice to the administrator
            site.Ajax("Chat_roommember,WebCs", "MailSession", "[\"10001\"]");
            string mail = "/ChatNew/roommail.aspx?r=" + mid, page = Site.Text(site.Get(mail));
            StringAssert.Contains("【" + name + "】会议通知", page);
            // the page's own hidden fields (the members, the filed entry) go back as a browser posts them
            var fields = new NameValueCollection { { "__EVENTARGUMENT", "Click" } };
            foreach (string id in new[] { "hid_mailuids", "hid_rcid" })
                fields[id] = Regex.Match(Regex.Match(page, "<input[^>]*\"" + id + "\"[^>]*>").Value, "value=\"([^\"]*)\"").Groups[1].Value;
            Assert.AreEqual("10001", fields["hid_mailuids"]);
            StringAssert.Contains("会议通知发送完毕！", Site.Text(site.PostBack(mail, page, "__EVENTTARGET", "Button1", fields)));
        }
    }
}
