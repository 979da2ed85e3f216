using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// With the file server on (FileSysSW, FileSysDir: 269's 文件服务器), uploads (325) go to disk and FilesDir: 131's 下载 (209, ReadFileContent)
    /// and 070's 套用模板 (FromFileTpls) read them there. Logged in on the server as "localhost", whose switch and folder the site keeps
    /// apart from the other spellings' (it keeps each one it reads until it restarts).
    /// </summary>
    [TestFixture]
    public class FileServerTests
    {
        static readonly string Store = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

        [Test]
        public void TwoFilesUploadedThereDownloadByteForByte()
        {
            byte[] first = Enumerable.Range(0, 25000).Select(i => (byte)(i * 7 + i / 256)).ToArray(), second = Encoding.UTF8.GetBytes("第二个文件");
            using (Data.SysPara("FileSysSW", "on"))
            using (Data.SysPara("FileSysDir", Directory.CreateDirectory(Store).FullName + "/"))
            {
                var site = Login();
                long folder = FileEditTests.Folder();
                long one = UpdatafileTests.Upload(site, folder, "甲.bin", first), two = UpdatafileTests.Upload(site, folder, "乙.txt", second);
                Assert.AreEqual("2", FileEditTests.Sql("select count(*) from FilesDir where CID in (" + one + ", " + two + ")"));
                Assert.AreEqual("0", FileEditTests.Sql("select count(*) from Files where ID in (" + one + ", " + two + ")"));
                CollectionAssert.AreEqual(first, Download(site, one));
                CollectionAssert.AreEqual(second, Download(site, two));
            }
        }

        [Test]
        public void ATemplateUploadedThereIsApplied()
        {
            using (Data.SysPara("FileSysSW", "on"))
            using (Data.SysPara("FileSysDir", Directory.CreateDirectory(Store).FullName + "/"))
            {
                var site = Login();
                long template = UpdatafileTests.Upload(site, Data.Templates("#FileTpls"), "通知.htm", Encoding.UTF8.GetBytes("<p>通知</p>"));
                long file = UpdatafileTests.Upload(site, FileEditTests.Folder(), "公文.htm", Encoding.UTF8.GetBytes("<p>草稿</p>"));
                string path = "/Property/TaoYongZW.aspx?CID=" + file, page = Site.Text(site.Get(path));
                StringAssert.StartsWith("<Script>parent.returnValue=1;", Site.Text(site.PostBack(path, page, "TaoCID", template.ToString())));
                Assert.AreEqual("<p>通知</p>", Encoding.UTF8.GetString(Download(site, file)));
                // The file's own content on the file server, which the site reads there (229), is the template's too.
                Assert.AreEqual("<p>通知</p>", Site.Text(site.Get("/File/ReadFile.aspx?CID=" + file)));
            }
        }

        [Test]
        public void ARoomsRecordsFiledThereDownload()
        {
            using (Data.SysPara("FileSysSW", "on"))
            using (Data.SysPara("FileSysDir", Directory.CreateDirectory(Store).FullName + "/"))
            {
                var site = Login();
                string mid = Regex.Match(Site.Text(site.Get("/ChatNew/Server.aspx?action=RoomShowList&u=10001")), "<div id=(\\d+) class=\"roomentran\"").Groups[1].Value;
                Assert.AreEqual("1", Site.Text(site.Get("/ChatNew/Server.aspx?action=LoginRoom&r=" + mid + "&uid=10001&ucname=admin")));
                string said = Guid.NewGuid().ToString("N");
                site.Get("/ChatNew/Server.aspx?action=PostMsg&r=" + mid + "&u=10001&rn=x&t=" + said + "&ran=1").Close();
                long archive = Convert.ToInt64(Data.AddCategory(0, "会议档案", "", suffix: "#Archive").Rows[0]["ID"]);
                string path = "/ChatNew/room_gd.aspx?r=" + mid, page = Site.Text(site.Get(path));
                var fields = new System.Collections.Specialized.NameValueCollection { { "Txet_StartDate", "2020-01-01" }, { "Txet_EndDate", "2099-01-01" }, { "Text_PID", archive.ToString() } };
                StringAssert.Contains("归档成功！", Site.Text(site.PostBack(path, page, "but_confirmgd", "归档", fields)));
                // 123 keeps the records as the entry's extra 1, on the file server.
                long filed = Convert.ToInt64(FileEditTests.Sql("select max(ID) from Catalog where PID = " + archive));
                Assert.AreEqual("1", FileEditTests.Sql("select count(*) from FilesDir where CID = " + filed + " and Sequence = 1"));
                StringAssert.Contains(said, Encoding.GetEncoding("gb2312").GetString(Download(site, filed, 1)));
            }
        }

        [Test]
        public void AnEntryOfModeEightyIsReadThere()
        {
            using (Data.SysPara("FileSysSW", "on"))
            using (Data.SysPara("FileSysDir", Directory.CreateDirectory(Store).FullName + "/"))
            {
                var site = Login();
                long file = UpdatafileTests.Upload(site, FileEditTests.Folder(), "八十.htm", Encoding.UTF8.GetBytes("<p>八十</p>"));
                Data.SetField(file, "Mode", "80");
                Assert.AreEqual("<p>八十</p>", Site.Text(site.Get("/File/ReadFile.aspx?CID=" + file)));
            }
        }

        [Test]
        public void AMailAttachmentSavedStaysOffTheFileServer()
        {
            using (Data.SysPara("FileSysSW", "on"))
            using (Data.SysPara("FileSysDir", Directory.CreateDirectory(Store).FullName + "/"))
            {
                var site = Login();
                long mail = Data.AddFile(0, "改附件");
                short one = Data.AddMailAttach(mail, "附件", Encoding.UTF8.GetBytes("一"));
                string save = "/soacsharp/MailExtSave.aspx?ItemID=" + mail + "&BatchX=1&SequenceX=" + one;
                Assert.AreEqual("保存成功", Site.Text(site.PostFile(save, "", "FileData", "doc.doc", Encoding.UTF8.GetBytes("改稿"))));
                // Mail_Attach is no file table: no FilesDir row for the attachment's ID, no catalogue size or file written for it.
                Assert.AreEqual("0", FileEditTests.Sql("select count(*) from FilesDir where CID = (select ID from Mail_Attach where CID = " + mail + " and Sequence = " + one + ")"));
            }
        }

        static Site Login()
        {
            var site = new Site();
            site.Get("/MisFrame/login.aspx?lgt=MM&svn=localhost&dbn=quatatix&rolusr=sa&rolpsw=sa&x1=admin&x2=admin").Close();
            return site;
        }

        /// <summary>131's 下载 of the entry's content number sequence, in the link's own spelling as its details give it.</summary>
        static byte[] Download(Site site, long id, int sequence = 0)
        {
            string link = Regex.Match(site.Ajax("File_FileList_FileList,Web", "GetMeg", "[" + id + "]"), "href=\\\\\"(\\.\\./file/Download\\.aspx\\?Cid=" + id + "(?:&|&amp;)Sequence=" + sequence + ")\\\\\">下载").Groups[1].Value;
            Assert.IsNotEmpty(link);
            return DownloadTests.Body(site.Get(new Uri(new Uri(Site.Root + "/FileList/FileList.aspx"), HttpUtility.HtmlDecode(link)).PathAndQuery));
        }
    }
}
