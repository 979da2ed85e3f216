using System;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// The archive's search dialogs, opened on a folder: 340 File/Find/mFind.aspx, 282 File/Find/cFind.aspx,
    /// 360 File/Find/efind.aspx and 043 Search/Mfind.aspx. Each keeps the search in the session and sends
    /// the main frame's right frame to the file list's search results.
    /// </summary>
    [TestFixture]
    public class SearchDialogTests
    {
        Site site;
        long folder;

        [SetUp]
        public void Open()
        {
            site = new Site();
            site.LoginAsAdmin();
            folder = Convert.ToInt64(Data.AddCategory(0, "档案" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]);
        }

        [Test]
        public void TheAdvancedSearchSendsTheRightFrameToTheResults()
        {
            string answer = Find("/File/Find/mFind.aspx?CID=" + folder, "__EVENTTARGET", "Button1", new NameValueCollection
            {
                { "RadioGroup", "2" }, { "searchKey", "合同" }, { "SearchYear", "3" }, { "category", "on" }, { "entry", "on" },
                { "Select4", "Subject" }, { "TEXTAREA1", "Author like '%张%' and MjID = '2'" },
            });
            StringAssert.Contains("window.opener.top.right.location.href='../../Filelist/FileList.aspx?SV=127.0.0.1,1433&DB=quatatix&Type=Search&CID=" + folder + "';", answer);
        }

        [Test]
        public void TheAdvancedSearchRefusesAYearThatIsNoNumber()
        {
            StringAssert.Contains("alert('你的检索条件非法,请重新输入!');", Find("/File/Find/mFind.aspx?CID=" + folder, "__EVENTTARGET", "Button1", new NameValueCollection { { "searchKey", "合同" }, { "SearchYear", "三" } }));
        }

        [Test]
        public void TheAuthorSearchWithoutAnEndDateSendsTheCallerToItsResults()
        {
            string answer = Find("/File/Find/cFind.aspx?CID=" + folder, "Button1", "查找", new NameValueCollection
            {
                { "writer", "系统管理员" }, { "startdate", "1/1/2024" }, { "enddate", "" }, { "Category", "on" }, { "R1", "1" },
            });
            StringAssert.StartsWith("<script>window.dialogArguments.top.right.location.href='../../Filelist/FileList.aspx?SV=127.0.0.1,1433&DB=quatatix&Type=SearchSP&CID=" + folder + "';window.close();</script>", answer);
        }

        [Test]
        public void TheAuthorSearchWithoutLimitListsTheAuthorsEntriesUnderTheFolder()
        {
            string author = "张" + Guid.NewGuid().ToString("N").Substring(0, 6);
            long a = Data.AddFile(folder, "甲", author: author), b = Data.AddFile(folder, "乙", author: author);
            Data.AddFile(folder, "丙");
            Data.AddFile(0, "丁", author: author);
            Assert.AreEqual(b + "," + a, AuthorSearch(author));
            Assert.AreEqual("", AuthorSearch("无此人" + author));
        }

        /// <summary>
        /// 282's dialog posted as a browser does, for 不限 (its default; lastDays(0), also for a start left empty) and
        /// the author given; then the IDs that the file list (131) is given for the search, comma-separated.
        /// </summary>
        string AuthorSearch(string author)
        {
            string path = "/File/Find/cFind.aspx?CID=" + folder, page = Site.Text(site.Get(path));
            string start = Regex.Match(page, "id=\"startdate\"[^>]* value=\"([^\"]*)\"").Groups[1].Value;
            StringAssert.Contains("days == 0 ? \"" + start + "\" :", page);
            string end = Regex.Match(page, "id=\"enddate\"[^>]* value=\"([^\"]*)\"").Groups[1].Value;
            StringAssert.Contains("onsubmit=\"if (!this.startdate.value) lastDays(0);\"", page);
            string answer = Site.Text(site.PostBack(path, page, "Button1", "查找", new NameValueCollection
            {
                { "writer", author }, { "startdate", start }, { "enddate", end }, { "el", "el6" }, { "Category", "on" }, { "Entry", "on" }, { "R1", "NoPz" },
            }));
            StringAssert.Contains("Type=SearchSP&CID=" + folder + "';window.close();", answer);
            return string.Join(",", Regex.Matches(site.Ajax("File_FileList_FileList,Web", "SearchSP", "[]"), "\\{\"ID\":(\\d+)").Cast<Match>().Select(m => m.Groups[1].Value));
        }

        [Test]
        public void TheFileSearchSendsTheRightFrameToTheResultsAndBlogKeysToTheOrganisations()
        {
            string path = "/File/Find/efind.aspx?CID=" + folder;
            StringAssert.Contains("opener.GetRightWindow().location.href='../../Filelist/FileList.aspx?SV=127.0.0.1,1433&DB=quatatix&Type=Search&CID=" + folder + "';",
                Find(path, "__EVENTTARGET", "Search", new NameValueCollection { { "RadioGroup", "2" }, { "searchKey", "BS:5" }, { "SearchYear", "2" }, { "category", "on" } }));
            StringAssert.Contains("opener.top.right.location.href='../FileList_Org.aspx?Type=Search';", Find(path, "__EVENTTARGET", "Search", new NameValueCollection { { "searchKey", "BLOGU:%%" }, { "SearchYear", "2" } }));
            StringAssert.Contains("alert('你的检索条件非法,请重新输入!');", Find(path, "__EVENTTARGET", "Search", new NameValueCollection { { "searchKey", "x" }, { "SearchYear", "" } }));
        }

        [Test]
        public void TheSearchFormOffersTheSecretLevelsAndKeepsTheSearch()
        {
            StringAssert.Contains("<script src=\"" + Site.Dir + "/ajax/Search_Mfind,Web.ashx\"", Site.Text(site.Get("/Search/Mfind.aspx?CID=" + folder)));
            StringAssert.Contains("\\u003cOPTION value='2'>秘密\\u003c/OPTION>", Ajax("GetMj", "[\"等于\"]"));
            StringAssert.Contains("\\u003c/SELECT>至\\u003cSELECT>\\u003cOPTION value='1'>永久", Ajax("GetBGQX", "[\"间于\"]"));
            Assert.AreEqual("{\"value\":null,\"error\":null}", Ajax("AJAXFind", "[\"MjID = '2'\",\"合同\",false,true,false,false,true,true,\"1/1/2020\",\"\"]"));
        }

        /// <summary>Opens the dialog, then posts it back with the fields given as its button does; gives the answer.</summary>
        string Find(string path, string button, string value, NameValueCollection fields)
        {
            string page = Site.Text(site.Get(path));
            return Site.Text(site.PostBack(path, page, button, value, fields));
        }

        /// <summary>Calls an Ajax method of 043's form as its client script does, in the site's session.</summary>
        string Ajax(string method, string args) => site.Ajax("Search_Mfind,Web", method, args);
    }
}
