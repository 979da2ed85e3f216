using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>004 Chat/AddARoomStyle.aspx, a room's new display style (the dialog of 115's RoomStyle.aspx), and 115's list of them.</summary>
    [TestFixture]
    public class AddARoomStyleTests
    {
        [Test]
        public void ANewStyleIsListedForItsRoomAndShownAgain()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int room = UpdateRoomTests.Add(site, UpdateRoomTests.Name());
            string path = "/Chat/AddARoomStyle.aspx?action=add&mid=" + room;
            var fields = new NameValueCollection { { "stylename", "醒目" }, { "hid0", "黑体" }, { "hid1", "14" }, { "hid2", "#cc0000" }, { "hid3", "1" }, { "hid4", "0" }, { "hid5", "#ffffcc" } };
            StringAssert.Contains("alert('成功添加样式:醒目');window.dialogArguments.document.forms[0].submit();", Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button1", "添加", fields)));
            var style = System.Text.RegularExpressions.Regex.Match(Site.Text(site.Get("/Chat/RoomStyle.aspx?Mid=" + room)), "<option value=\"(\\d+)\">醒目</option>");
            Assert.IsTrue(style.Success);
            string page = Site.Text(site.Get("/Chat/AddARoomStyle.aspx?action=upd&mid=" + room + "&UIStyleId=" + style.Groups[1].Value));
            StringAssert.StartsWith("<html>", page);
            StringAssert.Contains("value=\"醒目\"", page);
            StringAssert.Contains("<span style=\"FONT: 14px 'Arial'\" value=\"14\">", page);
            StringAssert.DoesNotContain("醒目", Site.Text(site.Get("/Chat/RoomStyle.aspx?Mid=0")));
        }
    }
}
