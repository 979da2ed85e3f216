using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>075 Chat/UpdateRoom.aspx, the old chat's room dialog (opened by 005's admin page): a new room, a room changed.</summary>
    [TestFixture]
    public class UpdateRoomTests
    {
        /// <summary>Posts the dialog's form as its 确定 does; gives the room's ID in the chat's room list (065), -1 when it is not there.</summary>
        internal static int Save(Site site, string query, string name, string start = "2026-01-01")
        {
            string path = "/Chat/UpdateRoom.aspx?" + query;
            var fields = new NameValueCollection
            {
                { "tb_Name", name }, { "tb_Description", "描述" + name }, { "tb_Announcement", "公告" + name },
                { "tb_StartDate", start }, { "tb_EndDate", "2030-01-01" }, { "cb_Enable", "on" },
            };
            StringAssert.Contains("RefreshRoomList(", Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "ButtonAddNew", "确定", fields)));
            Match m = Regex.Match(Site.Text(site.Get("/Chat/Server.aspx?action=GetRoomList")), "rid=\"(\\d+)\"[^>]*><img[^>]*>" + Regex.Escape(name) + "\\(");
            return m.Success ? int.Parse(m.Groups[1].Value) : -1;
        }

        internal static int Add(Site site, string name) => Save(site, "action=add&Mid=0", name);

        internal static string Name() => "房间" + Guid.NewGuid().ToString("N").Substring(0, 6);

        [Test]
        public void ANewRoomIsListedAndAChangedOneKeepsItsNewNameAndNotice()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int room = Add(site, Name());
            Assert.Greater(room, 0);
            string page = Site.Text(site.Get("/Chat/UpdateRoom.aspx?action=upd&Mid=" + room));
            StringAssert.Contains("value=\"01/01/2026\" name=\"tb_StartDate\"", page);
            string name = Name();
            Assert.AreEqual(room, Save(site, "action=upd&Mid=" + room, name));
            StringAssert.Contains("公告" + name, Site.Text(site.Get("/Chat/RoomBaseInfo.aspx?Mid=" + room)));
        }

        [Test]
        public void ARoomWithADateThatIsNoneIsNotMade()
        {
            var site = new Site();
            site.LoginAsAdmin();
            Assert.AreEqual(-1, Save(site, "action=add&Mid=0", Name(), "abc"));
        }
    }
}
