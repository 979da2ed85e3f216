using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>267 soacsharp/ExcelEdit.aspx?ItemID=&amp;BatchX=&amp;SequenceX=&amp;Suffix=&amp;user=, a mail attachment opened for editing in the document control.</summary>
    [TestFixture]
    public class ExcelEditTests
    {
        [Test]
        public void OpensEachAttachmentForEditingByItsType()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var sheet = WordReadOnlyTests.Settings(site, "/soacsharp/ExcelEdit.aspx?ItemID=7&BatchX=1&SequenceX=2&Suffix=XLSX&user=admin");
            Assert.AreEqual("MailExtOpen.aspx?ItemID=7&BatchX=1&SequenceX=2", sheet["WebOpen"]);
            Assert.AreEqual("MailExtSave.aspx?ItemID=7&BatchX=1&SequenceX=2", sheet["SaveDocURL"]);
            Assert.AreEqual("WebSaveAsExcel", sheet["WorkMode"]);
            Assert.AreEqual("admin", sheet["User"]);
            Assert.AreEqual("True", sheet["Toolbars"]);
            var word = WordReadOnlyTests.Settings(site, "/soacsharp/ExcelEdit.aspx?ItemID=7&BatchX=1&SequenceX=3&Suffix=doc&user=admin");
            Assert.AreEqual("WebSaveAsWord", word["WorkMode"]);
            Assert.AreEqual("Word.Document", word["Type"]);
            var show = WordReadOnlyTests.Settings(site, "/soacsharp/ExcelEdit.aspx?ItemID=7&BatchX=1&SequenceX=4&Suffix=ppt&user=admin");
            Assert.AreEqual("WebSaveAsPPT", show["WorkMode"]);
            Assert.AreEqual("PowerPoint.Show", show["Type"]);
        }
    }
}
