using System.Text;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>128 soacsharp/PdfRead.aspx?ItemID=&amp;BatchX=&amp;SequenceX=, the SOAPDF viewer's settings (the field __VIEWSTATEPCTRL) for an attachment.</summary>
    [TestFixture]
    public class PdfReadTests
    {
        [Test]
        public void GivesTheViewerTheAttachmentAsked()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "公文");
            short one = Data.AddMailAttach(mail, "附件一", Encoding.UTF8.GetBytes("一")), two = Data.AddMailAttach(mail, "附件二", Encoding.UTF8.GetBytes("二"));
            string first = Site.Text(site.Get("/soacsharp/PdfRead.aspx?ItemID=" + mail + "&BatchX=1&SequenceX=" + one));
            string second = Site.Text(site.Get("/soacsharp/PdfRead.aspx?ItemID=" + mail + "&BatchX=1&SequenceX=" + two));
            StringAssert.Contains("SOAPDF 阅读控件未能加载!", first);
            Assert.AreNotEqual(Settings(first), Settings(second));
        }

        static string Settings(string page)
        {
            Match m = Regex.Match(page, "<input type=\"hidden\" name=\"__VIEWSTATEPCTRL\" value=\"([^\"]+)\"");
            Assert.IsTrue(m.Success, page);
            return m.Groups[1].Value;
        }
    }
}
