using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>Forum/Forum_Main.aspx, the forum's home that manage.aspx, the top bar and 266's return open: the boards under gBbsID, each opening 207.</summary>
    [TestFixture]
    public class ForumMainTests
    {
        [Test]
        public void ListsTheForumsBoards()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long forum = ForumSubMainTests.Board("论坛首页");
            long board = Convert.ToInt64(Data.AddCategory(forum, "交流板块", "").Rows[0]["ID"]);
            using (Data.SysPara("gBbsID", forum.ToString()))
            {
                // 266's spelling after a post.
                string page = Site.Text(site.Get("/Forum/Forum_main.aspx"));
                StringAssert.Contains("交流板块", page);
                StringAssert.Contains("id=\"" + board + "\"", page);
                StringAssert.Contains("Forum_SubMain.aspx?CID=", page);
            }
        }
    }
}
