using System.Collections.Specialized;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 061 ChatNew/roomrecord_view.aspx, what was said in a room, at the address 057's 聊天记录 opens (its list: the page's
    /// load(), 064 GetRecord2 with the page's search); 查询 by a name; records deleted by the room's maker (Ajax RecordDel), then the list as it is now.
    /// </summary>
    [TestFixture]
    public class RoomRecordViewTests
    {
        /// <summary>A new open room where the administrator and a second user (registered) said two lines each; gives its ID.</summary>
        static string Room(Site admin, out string other)
        {
            string name = "记录" + System.DateTime.Now.Ticks;
            admin.Ajax("ChatNew_roominfo_view,WebCs", "Add", "[0,\"" + name + "\",\"2020-01-01 09:00\",\"2099-01-01 18:00\",1,0,0,\"\"]");
            string mid = Regex.Match(Site.Text(admin.Get("/ChatNew/RoomList.aspx")), "<li id=(\\d+) class=\"Mname1\"[^>]*>[^<]*<img[^>]*>" + name).Groups[1].Value;
            int uid = Data.Register("pw", out string login);
            other = "用户" + login;
            var site = new Site();
            site.Login(login, "pw");
            foreach (var said in new[] { new { s = admin, u = Data.Admin, t = "一" }, new { s = site, u = uid, t = "二" }, new { s = site, u = uid, t = "三" }, new { s = admin, u = Data.Admin, t = "四" } })
            {
                Assert.AreEqual("1", Site.Text(said.s.Get("/ChatNew/Server.aspx?action=LoginRoom&r=" + mid + "&uid=" + said.u + "&ucname=x")));
                said.s.Get("/ChatNew/Server.aspx?action=PostMsg&r=" + mid + "&u=" + said.u + "&rn=x&t=" + said.t + "句&ran=1").Close();
            }
            return mid;
        }

        /// <summary>The list the page's load() asks for: GetRecord2 with the page's own address's search.</summary>
        static string List(Site site, string path)
        {
            return Site.Text(site.Get("/ChatNew/Server.aspx?action=GetRecord2&pageId=0&" + path.Substring(path.IndexOf('?') + 1) + "&ran=1"));
        }

        [Test]
        public void TheRecordsTabShowsWhatWasSaidAndFindsByName()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string mid = Room(site, out string other);
            Match link = Regex.Match(HttpUtility.HtmlDecode(Site.Text(site.Get("/ChatNew/roominfo_head.aspx?r=" + mid))),
                "onclick=\"show\\('(roomrecord_view\\.aspx\\?r=)' \\+ r \\+ '([^']*)'\\)\"[^>]*>聊天记录");
            Assert.IsTrue(link.Success);
            string path = "/ChatNew/" + link.Groups[1].Value + mid + link.Groups[2].Value;
            StringAssert.Contains(">4项<", Site.Text(site.Get(path)));
            string all = List(site, path);
            foreach (string t in new[] { "一句", "二句", "三句", "四句" }) StringAssert.Contains(t, all);
            // 查询 by the second user's name, as the page's find() sends it (encoded twice)
            path = path.Replace("&m1=", "&m1=" + HttpUtility.UrlEncode(HttpUtility.UrlEncode(other)));
            StringAssert.Contains(">2项<", Site.Text(site.Get(path)));
            string his = List(site, path);
            StringAssert.Contains("三句", his);
            StringAssert.DoesNotContain("四句", his);
        }

        [Test]
        public void RecordsDeletedLeaveTheList()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string mid = Room(site, out _);
            string path = "/ChatNew/roomrecord_view.aspx?r=" + mid + "&type=group&view=admin&m1=&m2=&keyword=&sdate=&edate=";
            string page = Site.Text(site.Get(path));
            string[] ids = Regex.Matches(List(site, path), "<div id=(\\d+) class=\"clickoutdiv_a\"[^>]*><input type=checkbox />【[^】]*】[^<]*<br><div[^>]*>[一二]句")
                .Cast<Match>().Select(m => m.Groups[1].Value).ToArray();
            Assert.AreEqual(2, ids.Length);
            // a user who did not make the room deletes none
            var user = new Site();
            Data.Register("pw", out string login);
            user.Login(login, "pw");
            foreach (string id in ids) user.Ajax("ChatNew_roomrecord_view,WebCs", "RecordDel", "[" + id + "]");
            StringAssert.Contains(">4项<", Site.Text(site.Get(path)));
            foreach (string id in ids) site.Ajax("ChatNew_roomrecord_view,WebCs", "RecordDel", "[" + id + "]");
            // delrecords(): the count cleared, the pager's page posted back
            string script = Regex.Match(page, "function delrecords\\(\\) \\{[\\s\\S]*?\\n        \\}").Value;
            StringAssert.Contains("document.getElementById(\"hid_RecordCount\").value = \"\";", script);
            StringAssert.Contains("PagesControl_go(0);", script);
            StringAssert.Contains(">2项<", Site.Text(site.PostBack(path, page, "__EVENTTARGET", "PagesControl1$Go",
                new NameValueCollection { { "hid_RecordCount", "" }, { "PagesControl1$nPageInde", "0" } })));
            string now = List(site, path);
            StringAssert.Contains("三句", now);
            StringAssert.DoesNotContain("二句", now);
            StringAssert.DoesNotContain("一句", now);
        }
    }
}
