using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 220 soacsharp/WordReadOnly.aspx?ItemID=&amp;BatchX=&amp;SequenceX=&amp;Suffix=, a mail attachment opened read-only in the
    /// document control: the settings it hands the browser control (the SOAOfficeX stand-in's hidden field).
    /// </summary>
    [TestFixture]
    public class WordReadOnlyTests
    {
        [Test]
        public void OpensEachAttachmentReadOnlyByItsType()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var word = Settings(site, "/soacsharp/WordReadOnly.aspx?ItemID=12&BatchX=1&SequenceX=2&Suffix=DOCX");
            Assert.AreEqual("MailExtOpen.aspx?ItemID=12&BatchX=1&SequenceX=2", word["WebOpen"]);
            Assert.AreEqual("MailExtSave.aspx?ItemID=12&BatchX=1&SequenceX=2", word["SaveDocURL"]);
            Assert.AreEqual("soaRead", word["WorkMode"]);
            Assert.AreEqual("Word.Document", word["Type"]);
            Assert.AreEqual("False", word["Toolbars"]);
            var sheet = Settings(site, "/soacsharp/WordReadOnly.aspx?ItemID=12&BatchX=1&SequenceX=3&Suffix=xls");
            Assert.AreEqual("soaExcelRead", sheet["WorkMode"]);
            Assert.AreEqual("Excel.Sheet", sheet["Type"]);
        }

        internal static System.Collections.Specialized.NameValueCollection Settings(Site site, string path)
        {
            string page = Site.Text(site.Get(path));
            Match m = Regex.Match(page, "name=\"SOAOfficeCtrl\" id=\"SOAOfficeCtrl\" value=\"([^\"]*)\"");
            Assert.IsTrue(m.Success, page);
            return HttpUtility.ParseQueryString(HttpUtility.HtmlDecode(m.Groups[1].Value));
        }
    }
}
