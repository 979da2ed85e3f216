using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>028 Forum/Forum_Subject.aspx?CID=, a topic and its replies; 146 Forum/Forum_Attend.aspx?CID=, a reply posted from its 回复 link.</summary>
    [TestFixture]
    public class ForumSubjectTests
    {
        [Test]
        public void RepliesAreShownUnderTheTopic()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long topic = Topic(site, "讨论");
            string path = "/Forum/Forum_Subject.aspx?CID=" + topic;
            foreach (string reply in new[] { "赞成", "反对" })
            {
                string page = Site.Text(site.Get(path));
                var fields = new NameValueCollection { { "EditControl1$content", Uri.EscapeDataString(reply) }, { "__EVENTARGUMENT", "Click" } };
                site.PostBack(path, page, "__EVENTTARGET", "Submit1", fields).Close();
            }
            string shown = Site.Text(site.Get(path));
            StringAssert.Contains("赞成", shown);
            StringAssert.Contains("反对", shown);
            StringAssert.Contains("共1页/2条评论", shown);
        }

        [Test]
        public void AHiddenReplyFromTheAttendPageGoesBackToTheTopic()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long topic = Topic(site, "请回复");
            string subject = Site.Text(site.Get("/Forum/Forum_Subject.aspx?CID=" + topic));
            StringAssert.Contains("Forum_Attend.aspx?CID=" + topic, subject);
            string path = "/Forum/Forum_Attend.aspx?CID=" + topic;
            string page = Site.Text(site.Get(path));
            var answer = site.PostBack(path, page, "__EVENTTARGET", "Button", new NameValueCollection { { "Hidden1", "<p>同意</p>" }, { "Checkbox1", "on" } });
            StringAssert.Contains("/Forum/Forum_Subject.aspx?CID=" + topic, answer.Headers["Location"]);
            string shown = Site.Text(site.Get("/Forum/Forum_Subject.aspx?CID=" + topic));
            StringAssert.Contains("同意", shown);
            StringAssert.Contains("身份已隐藏", shown);
        }

        [Test]
        public void AReplyWhosePictureWasNotUploadedIsShown()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long topic = Topic(site, "看图");
            string path = "/Forum/Forum_Attend.aspx?CID=" + topic;
            string page = Site.Text(site.Get(path));
            site.PostBack(path, page, "__EVENTTARGET", "Button", new NameValueCollection { { "Hidden1", "<p>图在此<img src=\"file://localhost/C:\\图.jpg\"></p>" } }).Close();
            StringAssert.Contains("图在此", Site.Text(site.Get("/Forum/Forum_Subject.aspx?CID=" + topic)));
        }

        static long Topic(Site site, string subject)
        {
            long board = ForumSubMainTests.Board("板块" + subject);
            ForumSubMainTests.NewTopic(site, board, subject, "<p>" + subject + "</p>");
            string list = Site.Text(site.Get("/Forum/Forum_SubMain.aspx?CID=" + board));
            var m = System.Text.RegularExpressions.Regex.Match(list, @"Forum_Subject\.aspx\?[^""]*CID=(\d+)");
            Assert.IsTrue(m.Success, list);
            return long.Parse(m.Groups[1].Value);
        }
    }
}
