using System;
using System.IO;
using System.Net;
using System.Text;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 163 PublicFile/Default.aspx, the public archive portal, reached by its address: a visitor comes in
    /// as the guest, the login link logs him in (036); its lists and search are its Ajax methods.
    /// </summary>
    [TestFixture]
    public class PublicPortalTests
    {
        const string Page = "/PublicFile/";

        [Test]
        public void AVisitorComesInAsTheGuestWithTheLoginLink()
        {
            var site = new Site();
            HttpWebResponse r = site.Get(Page);
            Assert.AreEqual(HttpStatusCode.OK, r.StatusCode);
            string page = Site.Text(r);
            StringAssert.IsMatch("<title>\\s*公共文件\\s*</title>", page);
            StringAssert.Contains("var uid=10000;", page);
            StringAssert.Contains("onclick=\"LoginPage();\"", page);
            StringAssert.Contains("/ajax/PublicFile_Default,Web.ashx", page);
            StringAssert.Contains("AllLoad_1(el.id);", page); // a click on the tree lists the category
        }

        [Test]
        public void AfterTheLoginTheUserIsWelcomed()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get(Page));
            StringAssert.Contains("系统管理员,欢迎!", page);
            StringAssert.Contains("var uid=10001;", page);
        }

        [Test]
        public void ACategoryListsItsEntries()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "门户类 " + Guid.NewGuid().ToString("N"), "").Rows[0]["ID"]);
            long first = Data.AddFile(folder, "第一份"), second = Data.AddFile(folder, "第二份");
            var site = new Site();
            Site.Text(site.Get(Page));
            string ids = Ajax(site, "openCatlog", "[" + folder + ",\"\"]");
            StringAssert.IsMatch("\"Rows\":\\[\\{\"ID\":" + first + ",[^]]*\\},\\{\"ID\":" + second + ",[^]]*\\}\\]", ids);
            string list = Ajax(site, "GetCatlog", "[\"" + first + "," + second + "\",[\"Author\"]]");
            StringAssert.IsMatch("\"ID\":\"" + first + "\".*\"Subject\":\"第一份\".*\"Author\":\"test\".*\"ID\":\"" + second + "\".*\"Subject\":\"第二份\"", list);
            StringAssert.Contains("/Resources/images/Suffix/", list);
        }

        [Test]
        public void TheSearchFindsAnEntryBySubject()
        {
            string key = Guid.NewGuid().ToString("N");
            long file = Data.AddFile(0, "报告 " + key);
            var site = new Site();
            Site.Text(site.Get(Page));
            StringAssert.Contains("\"ID\":" + file + ",", Ajax(site, "GetCatalogList", "[0,10]"));
            string found = Ajax(site, "SheachWd", "[0,\"" + key + "\"]");
            StringAssert.Contains("\"ID\":" + file + ",", found);
            StringAssert.DoesNotContain("\"ID\":" + (file - 1) + ",", found);
        }

        [Test]
        public void AnEntryThatIsGoneGivesAnEmptyMessage()
        {
            long file = Data.AddFile(0, "说明");
            var site = new Site();
            Site.Text(site.Get(Page));
            StringAssert.Contains("正文与附件", Ajax(site, "GetMeg", "[" + file + "]"));
            Assert.AreEqual("{\"value\":\"\",\"error\":null}", Ajax(site, "GetMeg", "[" + (file + 100000) + "]"));
        }

        [Test]
        public void ItsBackButtonGoesToTheParentFoldersListOrFromNoneToTheDatabase()
        {
            long top = Convert.ToInt64(Data.AddCategory(0, "门户上级", "").Rows[0]["ID"]);
            long folder = Convert.ToInt64(Data.AddCategory(top, "门户下级", "").Rows[0]["ID"]);
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("value=\"返回上级\" onclick=\"location.href = PublicFile_Default.Goback(cid, '').value\"", Site.Text(site.Get(Page)));
            Assert.AreEqual("{\"value\":\"../MisFrame/misDataBase.aspx?DbDesc=&SV=127.0.0.1,1433&Db=quatatix\",\"error\":null}", Ajax(site, "Goback", "[0,\"\"]"));
            string back = Page + "FileList.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=" + top + "&Type=&Kind=0";
            Assert.AreEqual("{\"value\":\"" + back.Substring(Page.Length) + "\",\"error\":null}", Ajax(site, "Goback", "[" + folder + ",\"\"]"));
            string list = Site.Follow(back, site.Get(back));
            StringAssert.StartsWith("/FileList/FileList.aspx?", list);
            StringAssert.Contains("/ajax/File_FileList_FileList,Web.ashx", Site.Text(site.Get(list)));
        }

        /// <summary>Calls an Ajax method of the portal as its client script does, in the site's session.</summary>
        static string Ajax(Site site, string method, string args) => site.Ajax("PublicFile_Default,Web", method, args);
    }
}
