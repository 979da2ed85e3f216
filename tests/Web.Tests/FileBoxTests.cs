using System;
using System.IO;
using System.Net;
using System.Text;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 224 FileBox/Filelist.aspx, the file box's list: its tree opens a folder in the list (Ajax openCatlog),
    /// its buttons delete checked entries (DelFile) and go up (Goback).
    /// </summary>
    [TestFixture]
    public class FileBoxTests
    {
        [Test]
        public void TheListShowsAFoldersEntriesAndDeletesOne()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 8);
            long folder = Convert.ToInt64(Data.AddCategory(0, "文件箱" + name, "").Rows[0]["ID"]);
            long sub = Convert.ToInt64(Data.AddCategory(folder, "卷" + name, "").Rows[0]["ID"]);
            long file = Data.AddFile(folder, "报告" + name);
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/FileBox/Filelist.aspx?PageMode=File"));
            StringAssert.Contains("<a id=\"" + folder + "\"", page);
            StringAssert.Contains("return MisTreeView1_Click(this);", page);
            StringAssert.Contains("AllLoad_1(el.id);getElById('TreeView').style.display='none';", page);
            const string NotShowLi = "mode<50 and suffix<>'#Tpls' and suffix<>'#RecycleBin'";
            StringAssert.Contains("var NotShowLi = \"mode\\u003c50 and suffix\\u003c\\u003e\\u0027#Tpls\\u0027", page);

            string list = Ajax(site, "openCatlog", "[" + folder + ",\"\",\"" + NotShowLi + "\"]");
            StringAssert.Contains("\"ID\":" + sub + ",", list);
            StringAssert.Contains("\"ID\":" + file + ",", list);
            StringAssert.Contains("\"Subject\":\"报告" + name + "\"", list);

            Assert.AreEqual("{\"value\":null,\"error\":null}", Ajax(site, "DelFile", "[[" + file + "]]"));
            list = Ajax(site, "openCatlog", "[" + folder + ",\"\",\"" + NotShowLi + "\"]");
            StringAssert.Contains("\"ID\":" + sub + ",", list);
            StringAssert.DoesNotContain("\"ID\":" + file + ",", list);
        }

        [Test]
        public void GoingUpFromTheTopGivesNoFolder()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "文件箱", "").Rows[0]["ID"]);
            long sub = Convert.ToInt64(Data.AddCategory(folder, "卷", "").Rows[0]["ID"]);
            var site = new Site();
            site.LoginAsAdmin();
            Assert.AreEqual("{\"value\":\"" + folder + "\",\"error\":null}", Ajax(site, "Goback", "[" + sub + ",\"\"]"));
            Assert.AreEqual("{\"value\":\"-1\",\"error\":null}", Ajax(site, "Goback", "[0,\"\"]"));
        }

        /// <summary>Calls an Ajax method of the list as its client script does (args: its arguments as JSON), in the site's session.</summary>
        static string Ajax(Site site, string method, string args) => site.Ajax("FileBox_Filelist,Web", method, args);
    }
}
