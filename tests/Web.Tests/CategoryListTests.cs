using System;
using System.Collections.Specialized;
using System.Net;
using System.Text.RegularExpressions;
using NUnit.Framework;
using static ZaltaTro.ClTo_A;

namespace Web.Tests
{
    /// <summary>
    /// 027 File/Filelist.aspx, the file list of a category that the main frame's right frame opens
    /// (RightPage.aspx with the node's Id), with 324's search box (File/Find.ascx) on it, and 107
    /// File/FileList_Org.aspx, the organisations and staff the box finds.
    /// </summary>
    [TestFixture]
    public class CategoryListTests
    {
        const string SvDb = "SV=127.0.0.1%2c1433&DB=quatatix";

        /// <summary>A new category holding the files given (in that order); gives its ID.</summary>
        static long Category(params string[] files)
        {
            long cid = Convert.ToInt64(Data.AddCategory(0, "类目" + Guid.NewGuid().ToString("N").Substring(0, 8), "").Rows[0]["ID"]);
            foreach (string file in files) Data.AddFile(cid, file);
            return cid;
        }

        static string Unique(string prefix) { return prefix + Guid.NewGuid().ToString("N").Substring(0, 8); }

        /// <summary>The list that the right frame opens for category <paramref name="cid"/>, as RightPage.aspx sends it on.</summary>
        static string Open(Site site, long cid, out string path)
        {
            HttpWebResponse r = site.Get("/MisFrame/RightPage.aspx?Id=" + cid + "&" + SvDb);
            Assert.AreEqual(HttpStatusCode.Found, r.StatusCode);
            path = Site.Follow("/MisFrame/RightPage.aspx", r);
            StringAssert.StartsWith("/File/Filelist.aspx?", path);
            return Site.Text(site.Get(path));
        }

        [Test]
        public void TheRightFrameOpensTheCategorysFiles()
        {
            string a = Unique("甲文件"), b = Unique("乙文件");
            long cid = Category(a, b);
            var site = new Site();
            site.LoginAsAdmin();
            string page = Open(site, cid, out _);
            StringAssert.Contains("top.left.frames[0].ClickFileTitle(" + cid + ",'127.0.0.1,1433','quatatix');", page);
            StringAssert.Contains(">&nbsp;" + a + "</a>", page);
            StringAssert.Contains(">&nbsp;" + b + "</a>", page);
            StringAssert.Contains("共有2条记录/每页显示50条", page);
            StringAssert.Contains(">主题</a>", page);
            Assert.Less(page.IndexOf(a, StringComparison.Ordinal), page.IndexOf(b, StringComparison.Ordinal));
        }

        [Test]
        public void TheFilesTypeIconsLoadFromTheSitesVirtualDirectory()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Open(site, Category(Unique("图标文件")), out _);
            string icon = Regex.Match(page, "src=['\"](/[^'\"]*/Resources/images/Suffix/[^'\"]+)['\"]").Groups[1].Value;
            Assert.AreEqual(Site.Dir + "/Resources/images/Suffix/HTML16.Gif", icon);
            using (HttpWebResponse r = site.Get(icon))
            {
                Assert.AreEqual(HttpStatusCode.OK, r.StatusCode);
                Assert.Greater(DownloadTests.Body(r).Length, 0);
            }
        }

        [Test]
        public void ASubjectHeaderClickSortsTheListDescending()
        {
            string a = Unique("A文件"), b = Unique("B文件");
            long cid = Category(a, b);
            var site = new Site();
            site.LoginAsAdmin();
            string page = Open(site, cid, out string path);
            string sort = Regex.Match(page, "__doPostBack\\(&#39;([^&]+)&#39;,&#39;&#39;\\)\">主题</a>").Groups[1].Value;
            page = Site.Text(site.PostBack(path, page, "__EVENTTARGET", sort));
            StringAssert.Contains("主题↓", page);
            Assert.Greater(page.IndexOf(a, StringComparison.Ordinal), page.IndexOf(b, StringComparison.Ordinal));
        }

        [Test]
        public void APageNumberPastTheEndShowsTheLastPage()
        {
            string a = Unique("一文件"), b = Unique("二文件");
            long cid = Category(a, b);
            var site = new Site();
            site.LoginAsAdmin();
            site.SetCookie("FileMix", "1");
            site.SetCookie("FileMax", "1");
            string page = Site.Text(site.Get("/File/Filelist.aspx?PageNo=1&CID=" + cid + "&" + SvDb));
            StringAssert.Contains(b, page);
            StringAssert.DoesNotContain(a, page);
            StringAssert.Contains("共有2条记录/每页显示1条", page);
            page = Site.Text(site.Get("/File/Filelist.aspx?PageNo=7&CID=" + cid + "&" + SvDb));
            StringAssert.Contains(b, page);
            StringAssert.Contains("value=\"2\"", page);
        }

        [Test]
        public void AFileWithoutADateIsListed()
        {
            string a = Unique("无日期");
            long cid = Category(a);
            ProImageTests.Sql("update Catalog set FileDate = null where PID = " + cid);
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains(">&nbsp;" + a + "</a>", Open(site, cid, out _));
        }

        /// <summary>Searches with the list's search box; gives the answer.</summary>
        static HttpWebResponse Search(Site site, long cid, string text)
        {
            string path = "/File/Filelist.aspx?CID=" + cid + "&" + SvDb;
            string page = Site.Text(site.Get(path));
            return site.PostBack(path, page, "Find1$TempFind", "检索", new NameValueCollection { { "Find1$Findtext", text } });
        }

        [Test]
        public void TheSearchBoxListsTheFilesFound()
        {
            string key = Unique("检索");
            long cid = Category("丙" + key, "丁" + key, "戊文件");
            var site = new Site();
            site.LoginAsAdmin();
            HttpWebResponse r = Search(site, cid, key);
            Assert.AreEqual(HttpStatusCode.Found, r.StatusCode);
            string found = Site.Follow("/File/Filelist.aspx", r);
            Assert.AreEqual("/File/FileList.aspx?Type=Search&SV=127.0.0.1,1433&DB=quatatix&CID=" + cid, found);
            string page = Site.Text(site.Get(found));
            StringAssert.Contains("查找结果", page);
            StringAssert.Contains("丙" + key, page);
            StringAssert.Contains("丁" + key, page);
            StringAssert.DoesNotContain("戊文件", page);
            StringAssert.Contains("共有2条记录", page);
        }

        [Test]
        public void TheSearchBoxRefusesItsPrompt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(Search(site, Category(), "请输入关键词"));
            StringAssert.Contains("<script>alert('请输入检索词!');</script>", page);
        }

        [Test]
        public void ABlogSearchListsTheOrganisationAndItsStaff()
        {
            string key = Unique("Blog");
            long org = Convert.ToInt64(Data.AddCategory(0, key + "组织", "mireMexOrg").Rows[0]["ID"]);
            string login = Unique("s");
            var reg = new Cls_AddRegUser { UserName = login, UserCName = "职员" + login, Password = Data.Hash("pw") + ",###NETWEB", GZDW = "本单位", DRZW = "科员" };
            var cn = new System.Data.SqlClient.SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            using (cn) reg.AddRegUser(ref cn);
            long box = Convert.ToInt64(Data.AddCategory(org, key + "职员", "mireMexUser," + login).Rows[0]["ID"]);
            var site = new Site();
            site.LoginAsAdmin();
            HttpWebResponse r = Search(site, org, key);
            Assert.AreEqual(HttpStatusCode.Found, r.StatusCode);
            string found = Site.Follow("/File/Filelist.aspx", r);
            Assert.AreEqual("/File/FileList_Org.aspx?Type=Search", found);
            string page = Site.Text(site.Get(found));
            StringAssert.Contains("<a href='organization.aspx?CID=" + org + "' title='点击阅读'>" + key + "组织</a>", page);
            StringAssert.Contains("<a href='personal_Out.aspx?CID=" + box + "' title='点击阅读'>" + key + "职员</a>", page);
            StringAssert.Contains("职员" + login + "</td>", page);
            StringAssert.Contains(">科员</td>", page);
            StringAssert.Contains(">本单位</td>", page);
        }
    }
}
