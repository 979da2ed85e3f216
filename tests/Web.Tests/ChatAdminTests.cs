using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>005 Chat/admin.aspx, the old chat's room list for its administrator (019's 管理): its Ajax list and delete.</summary>
    [TestFixture]
    public class ChatAdminTests
    {
        [Test]
        public void TheAdministratorsRoomIsListedUntilDeleted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = UpdateRoomTests.Name();
            int room = UpdateRoomTests.Add(site, name);
            StringAssert.Contains("/ajax/Chat_Admin,WebCs.ashx", Site.Text(site.Get("/Chat/admin.aspx")));
            StringAssert.Contains("Mid='" + room + "' MName='" + name + "'", site.Ajax("Chat_Admin,WebCs", "RoomListHtml", "[]"));
            Assert.AreEqual("{\"value\":true,\"error\":null}", site.Ajax("Chat_Admin,WebCs", "DeleteAChatRoom", "[" + room + "]"));
            StringAssert.DoesNotContain("Mid='" + room + "'", site.Ajax("Chat_Admin,WebCs", "RoomListHtml", "[]"));
        }
    }
}
