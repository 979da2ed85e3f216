using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>006 File/archiveEnter.aspx, 332's 录入多个文件: entries added to the list (添加), edited in place (Ajax blur_saveEnter), written by 保存.</summary>
    [TestFixture]
    public class ArchiveEnterTests
    {
        [Test]
        public void TheEntriesAddedAndEditedAreSavedUnderTheFolder()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "录入" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]);
            string dialog = "/File/mireMexAddFile.aspx?CID=" + folder;
            string path = Site.Follow(dialog, site.PostBack(dialog, Site.Text(site.Get(dialog)), "__EVENTTARGET", "LAddMoreFile"));
            StringAssert.StartsWith("/File/archiveEnter.aspx?", path);
            string page = Site.Text(site.Get(path));
            for (int i = 0; i < 3; i++) page = Site.Text(site.PostBack(path, page, "__EVENTTARGET", "Button2"));
            StringAssert.Contains("文件清单", page);
            site.Ajax("File_ArchiveEnter,WebCs", "blur_saveEnter", "[0,\"Subject\",\"第一件\"]");
            site.Ajax("File_ArchiveEnter,WebCs", "blur_saveEnter", "[1,\"Subject\",\"第二件\"]");
            StringAssert.Contains("window.close();", Site.Text(site.PostBack(path, page, "Submit1", "保存")));
            Assert.AreEqual("第一件,第二件,", FileEditTests.Sql("select group_concat(ifnull(Subject, ''), ',') from (select * from Catalog where PID = " + folder + " order by ID)"));
        }
    }
}
