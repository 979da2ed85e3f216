using System;
using System.Data.SqlClient;
using System.IO;
using System.Net;
using NUnit.Framework;
using static ZaltaTro.ClTo_F;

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

        [Test]
        public void APasteAfterTheCutWasPastedLeavesTheFoldersAsTheyAre()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long from = Folder(), to = Folder(), file = Data.AddFile(from, "甲");
            Act(site, "cut", file.ToString(), from);
            Act(site, "paste", "", to);
            using (var again = site.Get("/File/File_edit.aspx?ACT=paste&SV=127.0.0.1%2c1433&DB=quatatix&CIDS=&PID=" + from))
                Assert.AreEqual(HttpStatusCode.OK, again.StatusCode);
            Assert.AreEqual("甲", Subjects(to));
        }

        /// <summary>
        /// With the file server on (FileSysSW, FileSysDir), a copy takes the content from the entry's file there (003 DrEdit
        /// CopyDrCatalog, GetFileList_Dr). Logged in on the server by another spelling, whose switch the site keeps apart
        /// (it keeps each one it reads until it restarts).
        /// </summary>
        [Test]
        public void ACopyTakesItsContentFromTheFileServer()
        {
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) + "/";
            Directory.CreateDirectory(dir);
            byte[] onServer = { 7, 8, 9, 10 };
            File.WriteAllBytes(dir + "甲.bin", onServer);
            long from = Folder(), to = Folder(), file = Data.AddFile(from, "甲");
            // Its content on the file server alone, as the upload pages put it there (rsToBin, FilesDir).
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            new Cls_FilesDirInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), CID = file, Operation = "Add", Sequence = 0, Suffix = ".bin", FileDir = "甲.bin" }.FilesDirInfo(ref cn);
            cn.Dispose();
            using (Data.SysPara("FileSysSW", "on"))
            using (Data.SysPara("FileSysDir", dir))
            {
                var site = new Site();
                site.Get("/MisFrame/login.aspx?lgt=MM&svn=127.0.0.1&dbn=quatatix&rolusr=sa&rolpsw=sa&x1=admin&x2=admin").Close();
                foreach (string act in new[] { "copy&CIDS=" + file + "&PID=" + from, "paste&CIDS=&PID=" + to })
                    Site.Text(site.Get("/File/File_edit.aspx?SV=127.0.0.1&DB=quatatix&ACT=" + act));
                Assert.AreEqual("甲", Subjects(to));
                // The copy's content, written where the file server keeps it (rsToBin), opens from there.
                CollectionAssert.AreEqual(onServer, DownloadTests.Body(site.Get("/File/ReadFile.aspx?CID=" + Sql("select ID from Catalog where PID = " + to))));
            }
        }

        /// <summary>The file server on for the session's spelling alone (kept by the site from a paste there): a copy from another spelling takes the content from the database (GetFileList_Db), a folder's too.</summary>
        [Test]
        public void AFolderCopiedToTheFileServerIsPastedWithTheFileAfterIt()
        {
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) + "/";
            long from = Folder(), to = Folder(), file = Data.AddFile(from, "甲"), sub = Convert.ToInt64(Data.AddCategory(from, "子", "").Rows[0]["ID"]);
            var site = new Site();
            using (Data.SysPara("FileSysSW", "on"))
            using (Data.SysPara("FileSysDir", Directory.CreateDirectory(dir).FullName + "/"))
            {
                site.Get("/MisFrame/login.aspx?lgt=MM&svn=127.0.0.1&dbn=quatatix&rolusr=sa&rolpsw=sa&x1=admin&x2=admin").Close();
                foreach (string act in new[] { "copy&CIDS=" + file + "&PID=" + from, "paste&CIDS=&PID=" + Folder() })
                    Site.Text(site.Get("/File/File_edit.aspx?SV=127.0.0.1&DB=quatatix&ACT=" + act));
            }
            foreach (string act in new[] { "copy&CIDS=" + file + "," + sub + "&PID=" + from, "paste&CIDS=&PID=" + to })
                Site.Text(site.Get("/File/File_edit.aspx?SV=127.0.0.1%2c1433&DB=quatatix&ACT=" + act));
            Assert.AreEqual("子,甲", Subjects(to));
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
