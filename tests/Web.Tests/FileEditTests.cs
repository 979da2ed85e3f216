using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>021 File/File_edit.aspx?ACT=copy|cut|paste|delete&amp;CIDS=&amp;PID=: the session's clipboard of entries, pasted under a folder; delete puts them in the recycle bin.</summary>
    [TestFixture]
    public class FileEditTests
    {
        [Test]
        public void CopiedAndCutEntriesArePastedAndDeletedOnesGoToTheBin()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long from = Folder(), to = Folder();
            long first = Data.AddFile(from, "甲"), second = Data.AddFile(from, "乙");
            Act(site, "copy", first + "," + second, from);
            Act(site, "paste", "", to);
            Assert.AreEqual("乙,甲", Subjects(to));
            Assert.AreEqual("甲,乙", Subjects(from));
            Act(site, "cut", first.ToString(), from);
            Act(site, "paste", "", to);
            Assert.AreEqual("乙", Subjects(from));
            Act(site, "delete", second.ToString(), from);
            Assert.AreEqual("", Subjects(from));
            Assert.AreEqual("#RecycleBin", FileEditTests.Sql("select Suffix from Catalog where ID = (select PID from Catalog where ID = " + second + ")"));
        }

        internal static long Folder() { return Convert.ToInt64(Data.AddCategory(0, "剪贴" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]); }

        internal static string Subjects(long folder) { return FileEditTests.Sql("select ifnull(group_concat(Subject, ','), '') from (select * from Catalog where PID = " + folder + " order by ID)"); }

        internal static string Sql(string text) { return Convert.ToString(ProImageTests.Sql(text)); }

        internal static void Act(Site site, string act, string cids, long pid)
        {
            Site.Text(site.Get("/File/File_edit.aspx?ACT=" + act + "&SV=127.0.0.1%2c1433&DB=quatatix&CIDS=" + cids + "&PID=" + pid));
        }
    }
}
