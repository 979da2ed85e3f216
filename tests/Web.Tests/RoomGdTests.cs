using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 123 ChatNew/room_gd.aspx?r= (057's 归档), a room's records filed as an entry of an archive category (picked in 055's
    /// ChatNew/room_MisTree.aspx?type=roomgd): the entry made with the room's fields and its records as an extra; no folder, refused.
    /// </summary>
    [TestFixture]
    public class RoomGdTests
    {
        [Test]
        public void ARoomsRecordsAreFiledAndNoFolderIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string rooms = Site.Text(site.Get("/ChatNew/Server.aspx?action=RoomShowList&u=10001"));
            string mid = Regex.Match(rooms, "<div id=(\\d+) class=\"roomentran\"").Groups[1].Value;
            long archive = System.Convert.ToInt64(Data.AddCategory(0, "会议档案", "", suffix: "#Archive").Rows[0]["ID"]);
            StringAssert.Contains("ChatNew_room_MisTree.isGDCatalog(el.id)", Site.Text(site.Get("/ChatNew/room_MisTree.aspx?type=roomgd&Mid=" + mid)));
            string path = "/ChatNew/room_gd.aspx?r=" + mid, page = Site.Text(site.Get(path));
            var fields = new NameValueCollection { { "Txet_StartDate", "2020-01-01" }, { "Txet_EndDate", "2099-01-01" }, { "Text_PID", "" } };
            StringAssert.Contains("未选择归档目录！", Site.Text(site.PostBack(path, page, "but_confirmgd", "归档", fields)));
            fields["Text_PID"] = archive.ToString();
            string filed = Site.Text(site.PostBack(path, page, "but_confirmgd", "归档", fields));
            StringAssert.Contains("<script>alert('归档成功！');exitGD();", filed);
            // exitGD(): the page asked afresh by its address (a GET), not its form posted again (which files the room again)
            StringAssert.Contains("function exitGD() { location.replace(location.pathname + location.search); }", filed);
            StringAssert.DoesNotContain("归档成功！", Site.Text(site.Get(path)));
            // filed: the room's details (058) show the entry under the category
            StringAssert.IsMatch("<span id=\"span_filepath\">[^<]*会议档案[^<]*</span>", Site.Text(site.Get("/ChatNew/roominfo_view.aspx?r=" + mid)));
        }
    }
}
