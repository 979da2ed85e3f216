using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>056 Chat/RoomBaseInfo.aspx?Mid=, a room's details (005's 基本信息).</summary>
    [TestFixture]
    public class RoomBaseInfoTests
    {
        [Test]
        public void ShowsTheRoomAndNothingForARoomThatIsNone()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = UpdateRoomTests.Name();
            int room = UpdateRoomTests.Add(site, name);
            string page = Site.Text(site.Get("/Chat/RoomBaseInfo.aspx?Mid=" + room));
            StringAssert.Contains("<span id=\"lb_Name\">" + name + "</span>", page);
            StringAssert.Contains("<span id=\"lb_Description\">描述" + name + "</span>", page);
            StringAssert.Contains("name=\"cb_Enable\" checked=\"checked\"", page);
            StringAssert.Contains("<span id=\"lb_Name\"></span>", Site.Text(site.Get("/Chat/RoomBaseInfo.aspx?Mid=999999")));
        }
    }
}
