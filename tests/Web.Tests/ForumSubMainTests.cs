using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>207 Forum/Forum_SubMain.aspx?CID=, a board's topics; 266 Forum/Forum_NewFile.aspx?CID=, a topic posted to it.</summary>
    [TestFixture]
    public class ForumSubMainTests
    {
        [Test]
        public void TopicsPostedToABoardAreListed()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long board = Board("板块");
            foreach (string subject in new[] { "第一个主题", "第二个主题" }) NewTopic(site, board, subject, "<p>" + subject + "</p>");
            string page = Site.Text(site.Get("/Forum/Forum_SubMain.aspx?CID=" + board));
            StringAssert.Contains(">第一个主题</a>", page);
            StringAssert.Contains(">第二个主题</a>", page);
            StringAssert.Contains("共1页/2个主题", page);
            StringAssert.Contains("Forum_NewFile.aspx?", page);
        }

        [Test]
        public void APageNumberPastTheEndShowsTheLastPage()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long board = Board("板块二");
            NewTopic(site, board, "唯一主题", "x");
            StringAssert.Contains(">唯一主题</a>", Site.Text(site.Get("/Forum/Forum_SubMain.aspx?CID=" + board + "&PageNo=9")));
        }

        [Test]
        public void TheHeadsSearchListsTheForumsTopicsWithTheKey()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long forum = Board("论坛");
            long board = Convert.ToInt64(Data.AddCategory(forum, "技术板块", "").Rows[0]["ID"]);
            NewTopic(site, board, "数据库备份问题", "x");
            NewTopic(site, board, "打印机", "x");
            using (Data.SysPara("gBbsID", forum.ToString()))
            {
                string path = "/Forum/Forum_SubMain.aspx?CID=" + board;
                var answer = site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Forum_Head1$Find1$Search", new NameValueCollection { { "Forum_Head1$Find1$Key", "备份" } });
                StringAssert.Contains("/Forum/Forum_SubMain.aspx?SV=", answer.Headers["Location"]);
                string page = Site.Text(site.Get("/Forum/Forum_SubMain.aspx"));
                StringAssert.Contains(">数据库备份问题</a>", page);
                StringAssert.DoesNotContain(">打印机</a>", page);
            }
        }

        [Test]
        public void WithoutACategoryOrAKeyTheForumsTopicsAreListed()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long forum = Board("论坛");
            long board = Convert.ToInt64(Data.AddCategory(forum, "无键板块", "").Rows[0]["ID"]);
            NewTopic(site, board, "无键主题", "x");
            using (Data.SysPara("gBbsID", forum.ToString()))
                StringAssert.Contains(">无键主题</a>", Site.Text(site.Get("/Forum/Forum_SubMain.aspx")));
        }

        public static long Board(string name) { return Convert.ToInt64(Data.AddCategory(0, name, "").Rows[0]["ID"]); }

        /// <summary>发表 on 266's page: the topic's subject and its text (Hidden1).</summary>
        public static void NewTopic(Site site, long board, string subject, string text)
        {
            string path = "/Forum/Forum_NewFile.aspx?CID=" + board;
            string page = Site.Text(site.Get(path));
            var answer = site.PostBack(path, page, "__EVENTTARGET", "Button", new NameValueCollection { { "subject", subject }, { "Hidden1", text } });
            StringAssert.EndsWith("/Forum/Forum_main.aspx", answer.Headers["Location"], Site.Text(answer));
        }
    }
}
