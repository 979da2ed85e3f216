using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>116 Archive/cancel.aspx?CID=, 131's 注销: an entry's archive number cancelled, then the tree and the list read again.</summary>
    [TestFixture]
    public class CancelTests
    {
        [Test]
        public void AFolderAndAFileLoseTheirArchiveNumbers()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "卷", "").Rows[0]["ID"]), file = Data.AddFile(folder, "件");
            ProImageTests.Sql("update Catalog set ArchiveNo = 'A-1' where ID in (" + folder + ", " + file + ")");
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("subHide(" + folder + ",'127.0.0.1,1433','quatatix')", Cancel(site, file));
            Assert.IsNull(ProImageTests.Sql("select ArchiveNo from Catalog where ID = " + file));
            Assert.AreEqual("A-1", ProImageTests.Sql("select ArchiveNo from Catalog where ID = " + folder));
            StringAssert.Contains("注销成功", Cancel(site, folder));
            Assert.IsNull(ProImageTests.Sql("select ArchiveNo from Catalog where ID = " + folder));
        }

        static string Cancel(Site site, long id)
        {
            string path = "/Archive/cancel.aspx?CID=" + id;
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button1", "注销"));
        }
    }
}
