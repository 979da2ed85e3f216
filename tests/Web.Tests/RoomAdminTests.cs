using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>ChatNew/RoomAdmin.aspx, where 058's 添加 of a room sends the frames: 166's ChatNew/roomadmin.aspx.</summary>
    [TestFixture]
    public class RoomAdminTests
    {
        [Test]
        public void TheLinksSpellingShowsTheRoomsAdmin()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("ChatNew_roomadmin", Site.Text(site.Get("/ChatNew/RoomAdmin.aspx?type=addgeneral")));
        }
    }
}
