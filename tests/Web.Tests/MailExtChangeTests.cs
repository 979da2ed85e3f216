using System;
using System.Text;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>210 ProcessMail/MailExt_change.aspx?ItemID=&amp;BatchX=&amp;SequenceX=, a process mail's attachment uploaded again.</summary>
    [TestFixture]
    public class MailExtChangeTests
    {
        [Test]
        public void ReplacesTheContentOfTheAttachmentChosen()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(Convert.ToInt64(Data.AddCategory(0, "公文", "").Rows[0]["ID"]), "公文");
            short one = Data.AddMailAttach(mail, "附件一", Encoding.UTF8.GetBytes("一")), two = Data.AddMailAttach(mail, "附件二", Encoding.UTF8.GetBytes("二"));
            string path = Site.Follow("/ProcessMail/MailExt_change.aspx", site.Get("/ProcessMail/MailExt_change.aspx?ItemID=" + mail + "&BatchX=1&SequenceX=" + two));
            StringAssert.Contains("&UploadID=", path);
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("<span id=\"Subjecttext\">附件二</span>", page);
            string answer = Site.Text(site.PostFile(path, page, "file", "新.txt", Encoding.UTF8.GetBytes("新内容"), new System.Collections.Specialized.NameValueCollection { { "Button1", "更换" } }));
            StringAssert.StartsWith("<script>parent.GetdialogArguments()", answer);
            Assert.AreEqual("新内容", Encoding.UTF8.GetString(Data.MailAttachContent(mail, two)));
            Assert.AreEqual("一", Encoding.UTF8.GetString(Data.MailAttachContent(mail, one)));
        }

        [Test]
        public void TakesAFileWhoseNameHasNoExtension()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(Convert.ToInt64(Data.AddCategory(0, "公文", "").Rows[0]["ID"]), "公文");
            short one = Data.AddMailAttach(mail, "附件一", Encoding.UTF8.GetBytes("一"));
            string path = Site.Follow("/ProcessMail/MailExt_change.aspx", site.Get("/ProcessMail/MailExt_change.aspx?ItemID=" + mail + "&BatchX=1&SequenceX=" + one));
            string answer = Site.Text(site.PostFile(path, Site.Text(site.Get(path)), "file", "README", Encoding.UTF8.GetBytes("新内容"), new System.Collections.Specialized.NameValueCollection { { "Button1", "更换" } }));
            StringAssert.StartsWith("<script>parent.GetdialogArguments()", answer);
            Assert.AreEqual("新内容", Encoding.UTF8.GetString(Data.MailAttachContent(mail, one)));
        }
    }
}
