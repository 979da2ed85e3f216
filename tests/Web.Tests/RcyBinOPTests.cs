using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>051 File/RcyBinOP.aspx?ACT=Restore|Clear&amp;CIDS=: entries of the recycle bin back where they were deleted from, or the bin emptied.</summary>
    [TestFixture]
    public class RcyBinOPTests
    {
        [Test]
        public void DeletedEntriesAreRestoredAndTheBinEmptied()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = FileEditTests.Folder();
            long first = Data.AddFile(folder, "甲"), second = Data.AddFile(folder, "乙");
            FileEditTests.Act(site, "delete", first + "," + second, folder);
            Assert.AreEqual("", FileEditTests.Subjects(folder));
            // The answer: the entries of the folder the last one went back to.
            Assert.AreEqual("2", Site.Text(site.Get("/File/RcyBinOP.aspx?ACT=Restore&CIDS=" + first + "," + second)));
            Assert.AreEqual("甲,乙", FileEditTests.Subjects(folder));
            FileEditTests.Act(site, "delete", first.ToString(), folder);
            string bin = FileEditTests.Sql("select PID from Catalog where ID = " + first);
            Assert.AreEqual("-1", Site.Text(site.Get("/File/RcyBinOP.aspx?ACT=Clear&CIDS=" + bin)));
            Assert.AreEqual("0", FileEditTests.Sql("select count(*) from Catalog where ID = " + first));
            // Not a bin: the procedure refuses, what the folder holds stays.
            Site.Text(site.Get("/File/RcyBinOP.aspx?ACT=Clear&CIDS=" + folder));
            Assert.AreEqual("乙", FileEditTests.Subjects(folder));
            // Not in the bin: restoring leaves it where it is.
            Assert.AreEqual("1", Site.Text(site.Get("/File/RcyBinOP.aspx?ACT=Restore&CIDS=" + second)));
            Assert.AreEqual("乙", FileEditTests.Subjects(folder));
        }
    }
}
