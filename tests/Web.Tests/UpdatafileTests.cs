using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>325 File/updatafile.aspx?CID=, the dialog that uploads files into a folder (the tree's 上传文件).</summary>
    [TestFixture]
    public class UpdatafileTests
    {
        [Test]
        public void UploadsEachChosenFileAsAnEntryOfTheFolder()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "上传" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]);
            string path = Site.Follow("/File/updatafile.aspx?CID=" + folder, site.Get("/File/updatafile.aspx?CID=" + folder));
            StringAssert.Contains("&UploadID=", path);
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("parent.closeWin();", Upload(site, path, page, "File1", "C:\\docs\\报告.txt", new byte[] { 65, 66, 67 }));
            Upload(site, path, page, "File2", "表.xls", new byte[] { 1 });
            // A file box left empty is passed over.
            Upload(site, path, page, "File3", "", new byte[0]);
            Assert.AreEqual("报告:.txt:3,表:.xls:1", ProImageTests.Sql("select group_concat(Subject || ':' || Suffix || ':' || length(f.ConTent)) from (select * from Catalog where PID = " + folder + " order by ID) k join Files f on f.ID = k.ID"));
        }

        /// <summary>Uploads one file into the folder through the dialog, as the tree's 上传文件 opens it; gives the new entry's ID.</summary>
        internal static long Upload(Site site, long folder, string name, byte[] content)
        {
            string path = Site.Follow("/File/updatafile.aspx?CID=" + folder, site.Get("/File/updatafile.aspx?CID=" + folder));
            StringAssert.Contains("parent.closeWin();", Upload(site, path, Site.Text(site.Get(path)), "File1", name, content));
            return Convert.ToInt64(ProImageTests.Sql("select max(ID) from Catalog where PID = " + folder));
        }

        /// <summary>上传: the button's postback (its argument Click) with one file.</summary>
        static string Upload(Site site, string path, string page, string box, string name, byte[] content)
        {
            return Site.Text(site.PostFile(path, page, box, name, content, new NameValueCollection { { "__EVENTTARGET", "Button2" }, { "__EVENTARGUMENT", "Click" } }));
        }
    }
}
