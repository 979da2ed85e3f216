using System.Collections.Specialized;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>dele.aspx?deltype=DelAtt&amp;Sequence=&amp;itemID= (written): 028 Forum_Subject's 删除 of a topic's attachment, then back to the topic.</summary>
    [TestFixture]
    public class DeleTests
    {
        [Test]
        public void DeleteTakesTheAttachmentOffTheTopic()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long topic = Data.AddFile(0, "带附件的主题");
            foreach (string name in new[] { "a.txt", "b.txt" })
            {
                string upload = Site.Follow("/file/Append_Attach.aspx?TypeX=File&ItemID=" + topic, site.Get("/file/Append_Attach.aspx?TypeX=File&ItemID=" + topic));
                site.PostFile(upload, Site.Text(site.Get(upload)), "file", name, Encoding.UTF8.GetBytes(name), new NameValueCollection { { "subject", name } }).Close();
            }
            string path = "/Forum/Forum_Subject.aspx?CID=" + topic;
            string page = Site.Text(site.Get(path));
            Match link = Regex.Match(page, "<a href='\\.\\./(dele\\.aspx\\?[^']*&deltype=DelAtt&BatchID=0&Sequence=1&itemID=" + topic + ")' >删除</a>");
            Assert.IsTrue(link.Success, page);
            HttpWebResponse answer = site.Get("/" + link.Groups[1].Value);
            Assert.AreEqual(Site.Dir + path, answer.Headers["Location"]);
            page = Site.Text(site.Get(path));
            StringAssert.DoesNotContain("Sequence=1&itemID=" + topic, page);
            StringAssert.Contains("Sequence=2&itemID=" + topic, page);
        }
    }
}
