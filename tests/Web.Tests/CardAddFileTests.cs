using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>285 BankCard/CardAddFile.aspx?ID=folder, the dialog that adds a new (HTML) file under a folder.</summary>
    [TestFixture]
    public class CardAddFileTests
    {
        [Test]
        public void AddsTwoFilesAndGivesTheFolderBack()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "卡片" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]);
            string path = "/BankCard/CardAddFile.aspx?ID=" + folder;
            Assert.AreEqual("<Script>window.returnValue='" + folder + "';window.close()</Script>", Add(site, path, "第一张", "3"));
            // No page count (the field the code checks for empty) leaves the program's default.
            StringAssert.Contains("window.returnValue='" + folder + "'", Add(site, path, "第二张", ""));
            Assert.AreEqual("第一张:3,第二张:1", ProImageTests.Sql("select group_concat(Subject || ':' || Pages) from (select * from Catalog where PID = " + folder + " order by ID)"));
        }

        static string Add(Site site, string path, string subject, string pages)
        {
            string page = Site.Text(site.Get(path));
            return Site.Text(site.PostBack(path, page, "ImageButton1", "确定", new NameValueCollection { { "Subject", subject }, { "Author", "test" }, { "Quantity", pages } }));
        }
    }
}
