using System;
using System.Text;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>The editors' SaveDocURL, soacsharp/MailExtSave.aspx?ItemID=&amp;BatchX=&amp;SequenceX=: the edited attachment posted by the document control stored over it; nothing posted, refused.</summary>
    [TestFixture]
    public class MailExtSaveTests
    {
        [Test]
        public void StoresThePostedDocumentOverTheAttachment()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "改附件");
            short one = Data.AddMailAttach(mail, "附件一", Encoding.UTF8.GetBytes("一")), two = Data.AddMailAttach(mail, "附件二", Encoding.UTF8.GetBytes("二"));
            string save = "/soacsharp/" + WordReadOnlyTests.Settings(site, "/soacsharp/ExcelEdit.aspx?ItemID=" + mail + "&BatchX=1&SequenceX=" + two + "&Suffix=doc&user=admin")["SaveDocURL"];
            Assert.AreEqual("保存成功", Site.Text(site.PostFile(save, "", "FileData", "doc.doc", Encoding.UTF8.GetBytes("改稿"))));
            Assert.AreEqual("改稿", Encoding.UTF8.GetString(Data.MailAttachContent(mail, two)));
            Assert.AreEqual("一", Encoding.UTF8.GetString(Data.MailAttachContent(mail, one)));
            StringAssert.StartsWith("保存失败", Site.Text(site.Post(save, new System.Collections.Specialized.NameValueCollection())));
        }
    }
}
