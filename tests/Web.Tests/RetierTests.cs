using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>127 File/Retier.aspx, the database node's 数据整理: each entry's tier rebuilt from its depth.</summary>
    [TestFixture]
    public class RetierTests
    {
        [Test]
        public void TheTiersAreRebuilt()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "层", "").Rows[0]["ID"]), file = Data.AddFile(folder, "次");
            ProImageTests.Sql("update Catalog set Tier = 7 where ID in (" + folder + ", " + file + ")");
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("showModalDialog(\"../File/Retier.aspx\"", Site.Text(site.Get("/MisFrame/tree.aspx")));
            StringAssert.Contains("整理完毕", Site.Text(site.PostBack("/File/Retier.aspx", Site.Text(site.Get("/File/Retier.aspx")), "Button1", "开始整理")));
            Assert.AreEqual(1L, ProImageTests.Sql("select Tier from Catalog where ID = " + folder));
            Assert.AreEqual(2L, ProImageTests.Sql("select Tier from Catalog where ID = " + file));
        }
    }
}
