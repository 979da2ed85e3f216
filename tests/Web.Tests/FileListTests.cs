using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 131 FileList/FileList.aspx, the archive browser that the desktop's 更多 and the search dialogs link:
    /// the page, then its client script's Ajax calls (File_FileList_FileList) in the same session.
    /// </summary>
    [TestFixture]
    public class FileListTests
    {
        const string Db = "SV=127.0.0.1%2c1433&DB=quatatix";

        [Test]
        public void AFolderListsItsEntriesSortedAsAskedWithTheirMenu()
        {
            long parent = Convert.ToInt64(Data.AddCategory(0, "全宗", "").Rows[0]["ID"]);
            long folder = Convert.ToInt64(Data.AddCategory(parent, "档案" + Guid.NewGuid().ToString("N"), "").Rows[0]["ID"]);
            long a = Data.AddFile(folder, "A文件"), b = Data.AddFile(folder, "B文件");
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/FileList/Filelist.aspx?" + Db + "&CID=" + folder));
            StringAssert.Contains("/ajax/File_FileList_FileList,Web.ashx", page);
            StringAssert.Contains("var uid=10001", page);
            StringAssert.Contains("\"value\":\"档案", Ajax(site, "GetCatName", "\"\"", "\"" + folder + "\""));
            Assert.AreEqual(b + "," + a, Ids(Value(Ajax(site, "openCatlog", folder.ToString(), "\"Subject desc\""))));
            string rows = Ajax(site, "GetCatlog", "\"" + a + "," + b + "\"", "[\"Subject\",\"Author\"]");
            StringAssert.IsMatch("\"SuffImg\":\"" + Site.Dir + "/Resources/images/Suffix/HTML32.png\".*\"ID\":\"" + a + "\".*\"Subject\":\"A文件\".*\"ID\":\"" + b + "\".*\"Subject\":\"B文件\"", rows);
            StringAssert.Contains("\"value\":\"FileList.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=" + parent + "&Type=&Kind=0\"", Ajax(site, "Goback", folder.ToString(), "\"\""));
            StringAssert.Contains("{\"id\":\"45\",\"mText\":\"新建目录\",\"mImg\":\"\",\"mBold\":\"0\",\"mEnable\":\"1\",\"mVisible\":\"1\"", Ajax(site, "MenuBar", folder.ToString(), "\"DB,1\""));
        }

        [Test]
        public void TheMenuBarsNewFolderNewFileAndUploadOpenTheirDialogsOnTheFolder()
        {
            string name = "档案" + Guid.NewGuid().ToString("N").Substring(0, 8);
            long folder = Convert.ToInt64(Data.AddCategory(0, name, "").Rows[0]["ID"]);
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/FileList/FileList.aspx?" + Db + "&CID=" + folder));
            StringAssert.Contains("onclick='menu(\" + bar[i].id + \")'", page);
            var add = Regex.Match(page, "if \\(no == 45\\) showModalDialog\\(\"([^\"]+)\" \\+ id \\+ \"&suf=\" \\+ \\(id > 0 \\? \"(\\w+)\"").Groups;
            StringAssert.Contains("<span id=\"Path\">\\" + name + "</span>", Site.Text(site.Get("/FileList/" + add[1].Value + folder + "&suf=" + add[2].Value)));
            string file = Regex.Match(page, "if \\(no == 46\\) \\{ var r = showModalDialog\\(\"([^\"]+)\" \\+ id,").Groups[1].Value;
            StringAssert.Contains("\\" + name + "</td>", Site.Text(site.Get("/FileList/" + file + folder)));
            string upload = "/FileList/" + Regex.Match(page, "if \\(no == 102\\) showModalDialog\\(\"([^\"]+)\" \\+ id, window").Groups[1].Value + folder;
            StringAssert.Contains("<span id=\"Path\">\\" + name + "</span>", Site.Text(site.Get(Site.Follow(upload, site.Get(upload)))));
        }

        [Test]
        public void AFilesDetailsLinkItsDownloadInTheLinksOwnSpelling()
        {
            byte[] content = Encoding.UTF8.GetBytes("下载的内容");
            long id = DownloadTests.Stored(content);
            var site = new Site();
            site.LoginAsAdmin();
            string link = Regex.Match(Ajax(site, "GetMeg", id.ToString()), "href=\\\\\"(\\.\\./file/Download\\.aspx\\?Cid=" + id + "[^\\\\]*)\\\\\">下载").Groups[1].Value;
            string path = new Uri(new Uri(Site.Root + "/FileList/FileList.aspx"), HttpUtility.HtmlDecode(link)).PathAndQuery;
            StringAssert.StartsWith(Site.Dir + "/file/Download.aspx?Cid=" + id + "&Sequence=0", path);
            using (HttpWebResponse r = site.Get(path))
            {
                Assert.AreEqual(HttpStatusCode.OK, r.StatusCode);
                CollectionAssert.AreEqual(content, DownloadTests.Body(r));
            }
        }

        [Test]
        public void AnArchiveAndItsEventArchiveHaveTheirIconsByMode()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "档案室", "").Rows[0]["ID"]);
            long archive = Convert.ToInt64(Data.AddCategory(folder, "全宗", "", suffix: "#OrgCategory", mode: 50).Rows[0]["ID"]);
            long events = Convert.ToInt64(Data.AddCategory(folder, "案卷", "", suffix: "#Archive", mode: 51).Rows[0]["ID"]);
            var site = new Site();
            site.LoginAsAdmin();
            string rows = Ajax(site, "GetCatlog", "\"" + archive + "," + events + "\"", "[\"Subject\"]");
            StringAssert.IsMatch("\"SuffImg\":\"[^\"]*/Suffix/Archiveclose32.Gif\".*\"ID\":\"" + archive + "\".*\"SuffImg\":\"[^\"]*/Suffix/subArchive32.Gif\".*\"ID\":\"" + events + "\"", rows);
        }

        [Test]
        public void ASearchListsWhatTheSessionAsks()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "检索", "").Rows[0]["ID"]);
            string key = Guid.NewGuid().ToString("N");
            long found = Data.AddFile(folder, "报告" + key);
            Data.AddFile(folder, "其他");
            var site = new Site();
            site.LoginAsAdmin();
            Assert.AreEqual("{\"value\":true,\"error\":null}", Ajax(site, "AllFind", folder.ToString(), "\"" + key + "\""));
            StringAssert.Contains("var uid=10001", Site.Text(site.Get("/Filelist/FileList.aspx?" + Db + "&Type=Search&CID=" + folder)));
            StringAssert.Contains("\"value\":\"查找结果\"", Ajax(site, "GetCatName", "\"Search\"", "\"" + folder + "\""));
            Assert.AreEqual(found.ToString(), Ids(Value(Ajax(site, "Search", "\"\""))));
        }

        [Test]
        public void ItsSearchLinksOpenTheSearchDialogsOnTheFolder()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "检索" + Guid.NewGuid().ToString("N"), "").Rows[0]["ID"]);
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/FileList/FileList.aspx?" + Db + "&CID=" + folder));
            StringAssert.Contains("function find(url) { window.open(url + \"?CID=\" + cid,", page);
            StringAssert.Contains("function GetRightWindow() { return window; }", page);
            StringAssert.Contains("showModalDialog('../File/Find/cFind.aspx?CID=' + cid, window)", page);
            var dialogs = Regex.Matches(page, "javascript:find\\('\\.\\.(/[^']+)'\\)").Cast<Match>().Select(m => m.Groups[1].Value).Concat(new[] { "/File/Find/cFind.aspx" });
            CollectionAssert.AreEquivalent(new[] { "/File/Find/efind.aspx", "/File/Find/mFind.aspx", "/Search/Mfind.aspx", "/File/Find/cFind.aspx" }, dialogs);
            foreach (string d in dialogs)
                using (HttpWebResponse r = site.Get(d + "?CID=" + folder)) Assert.AreEqual(HttpStatusCode.OK, r.StatusCode, d);
        }

        [Test]
        public void WithoutAFolderThePageNamesTheDatabaseAndGoesBackToIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("var uid=10001", Site.Text(site.Get("/FileList/FileList.aspx?" + Db)));
            Assert.AreEqual("{\"value\":\"quatatix\",\"error\":null}", Ajax(site, "GetCatName", "\"\"", "\"\""));
            Assert.AreEqual("{\"value\":\"../MisFrame/misDataBase.aspx?DbDesc=&SV=127.0.0.1,1433&Db=quatatix\",\"error\":null}", Ajax(site, "Goback", "0", "\"\""));
        }

        [Test]
        public void ATopFoldersBackGoesToTheDatabasesTopAndItsCardHasNoPreviousOrNext()
        {
            long top = Convert.ToInt64(Data.AddCategory(0, "顶层" + Guid.NewGuid().ToString("N"), "").Rows[0]["ID"]);
            var site = new Site();
            site.LoginAsAdmin();
            Assert.AreEqual("{\"value\":\"FileList.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=0\",\"error\":null}", Ajax(site, "Goback", top.ToString(), "\"\""));
            string card = Site.Text(site.Get("/Property/mireMexCards.aspx?ItemID=" + top));
            StringAssert.Contains("name=\"PutCID\"", card);
            StringAssert.DoesNotContain("MyProCard$Button1", card);
            StringAssert.DoesNotContain("MyProCard$Button2", card);
        }

        [Test]
        public void AUserWithoutRightsOnTheFolderCannotMakeOneInIt()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "无权", "").Rows[0]["ID"]);
            Data.Register("pw", out string name);
            var site = new Site();
            StringAssert.Contains("parent.closeWin();", site.Login(name, "pw"));
            StringAssert.Contains("{\"id\":\"45\",\"mText\":\"新建目录\",\"mImg\":\"\",\"mBold\":\"0\",\"mEnable\":\"0\",\"mVisible\":\"0\"", Ajax(site, "MenuBar", folder.ToString(), "\"DB,1\""));
        }

        [Test]
        public void TheMorePageAnswers()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("id=\"form1\"", Site.Text(site.Get("/FileList/FileList_More.aspx")));
        }

        static string Value(string answer) { return Regex.Match(answer, "^\\{\"value\":(.*),\"error\":null\\}$").Groups[1].Value; }

        /// <summary>The IDs of a table's rows, in their order, comma-separated.</summary>
        static string Ids(string table) { return string.Join(",", Regex.Matches(table, "\\{\"ID\":(\\d+)").Cast<Match>().Select(m => m.Groups[1].Value)); }

        /// <summary>Calls an Ajax method of the page as its client script does, in the site's session.</summary>
        static string Ajax(Site site, string method, params string[] args) => site.Ajax("File_FileList_FileList,Web", method, "[" + string.Join(",", args) + "]");
    }
}
