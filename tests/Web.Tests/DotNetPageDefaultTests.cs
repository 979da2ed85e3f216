using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 198 web/Default.aspx, the portal page, which 003's ASClass.Handler runs for web/NAME.ashx (PageName NAME): the
    /// skin of SysInitVal.ini's [ver] ProjectsName (web/Web/Skin.xml, web/web/Portal) gives its template and places the
    /// portal controls (103, 308, 347, 352, 365; 354 on the page Gazette), which read the catalogue as the guest.
    /// </summary>
    [TestFixture]
    public class DotNetPageDefaultTests
    {
        /// <summary>A folder with a section holding an entry, and the page of the address given (with the folder's CID), as the administrator, or in the site's session given.</summary>
        static string PortalPage(string address, out string name, out long folder, out long section, Site site = null)
        {
            name = Guid.NewGuid().ToString("N").Substring(0, 8);
            folder = Convert.ToInt64(Data.AddCategory(0, "门户" + name, "").Rows[0]["ID"]);
            section = Convert.ToInt64(Data.AddCategory(folder, "栏目" + name, "").Rows[0]["ID"]);
            Data.AddFile(section, "文章" + name);
            if (site == null)
            {
                site = new Site();
                site.LoginAsAdmin();
            }
            return Site.Text(site.Get(address + folder));
        }

        [Test]
        public void TheHomePlacesTheControlsWithAFoldersSections()
        {
            string page = PortalPage("/web/Default.aspx?CID=", out string name, out long folder, out long section);
            StringAssert.Contains("当前位置:\\门户" + name + "</span>", page);
            StringAssert.Contains("_CatName\">门户" + name + "</span>", page);
            StringAssert.Contains("<a href='Archiverad.ashx?Url=&CID=1' target='_self'>客户资料</a>", page);
            StringAssert.Contains("?CID=" + section + "' TARGET=_self title='栏目" + name + "'>栏目" + name + "</a>", page);
            StringAssert.Contains("&CID=" + section + "&Url=' title='浏览更多' target='_self' >栏目" + name + "</a>", page);
            StringAssert.Contains("title='文章" + name + "'>文章" + name + "</a>", page);
        }

        /// <summary>The handler keeps the session (IRequiresSessionState) for the page it runs: a guest's, or a logged-in user's, which stays his.</summary>
        [Test]
        public void TheControlsArchiveradLinkShowsTheEntryToAGuestAndToAUser()
        {
            var user = new Site();
            user.LoginAsAdmin();
            foreach (Site site in new[] { new Site(), user })
            {
                string page = PortalPage("/web/Archiverad.ashx?Url=&CID=", out string name, out long folder, out long section, site);
                StringAssert.Contains("<title>档案</title>", page);
                StringAssert.Contains("当前位置:\\门户" + name + "</span>", page);
                StringAssert.Contains("_CatName\">门户" + name + "</span>", page);
                StringAssert.Contains("<a href='" + Site.Dir + "/web/Archiverad.ashx?MID=" + folder + "&CID=" + section + "&Url=' title='浏览更多' target='_self' >栏目" + name + "</a>", page);
                StringAssert.Contains("title='文章" + name + "'>文章" + name + "</a>", page);
            }
            StringAssert.Contains("var uid=10001", Site.Text(user.Get("/FileList/FileList.aspx?SV=127.0.0.1%2c1433&DB=quatatix")));
        }

        /// <summary>An address in Url, escaped as 365's links give it, reaches the page whole: the handler passes the query on as it came.</summary>
        [Test]
        public void AnEscapedAddressInUrlReachesThePageWhole()
        {
            const string url = "http%3a%2f%2f127.0.0.1%2fread.aspx%3fk%3d1%26n%3d2";
            string page = PortalPage("/web/Archiverad.ashx?Url=" + url + "&CID=", out string name, out long folder, out long section, new Site());
            StringAssert.Contains("当前位置:\\门户" + name + "</span>", page);
            StringAssert.Contains("&CID=" + section + "&Url=" + url + "' title='浏览更多'", page);
        }

        /// <summary>A folder of nine pages of sections: a middle page's links (003's SetAllow, which 365 calls) carry its CID once.</summary>
        [Test]
        public void AMiddlePagesLinksCarryTheFoldersCidOnce()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "分页", "").Rows[0]["ID"]);
            for (int i = 0; i < 45; i++)
                Data.AddCategory(folder, "栏目" + i, "");
            string page = Site.Text(new Site().Get("/web/Default.aspx?RFpageNo=4&CID=" + folder));
            StringAssert.Contains("/web/Default.aspx?RFpageNo=3&amp;CID=" + folder + "'>[4]</a>", page);
        }

        [Test]
        public void TheGazettePageGoesOnToTheNewestIssueAsTheGuest()
        {
            const long gazette = 2; // the folder 期刊 of a first start, that the skin's Gazette.xml names (CatId)
            long older = Data.AddFile(gazette, "第1期", date: DateTime.Now.AddDays(-7)), newer = Data.AddFile(gazette, "第2期");
            Data.AddFile(gazette, "目录", date: DateTime.Now.AddDays(1)); // not an issue: not 第…期
            var guest = new Site();
            string issue = Site.Follow("/web/Default.aspx", guest.Get("/web/Default.aspx?PageName=Gazette"));
            Assert.AreEqual("/web/Archiverad.ashx?CID=" + newer + "&Mid=" + gazette, issue);
            StringAssert.Contains("当前位置:\\期刊\\第2期</span>", Site.Text(guest.Get(issue)));
        }

        [Test]
        public void AnUnknownPageNameAnswersItsErrorText()
        {
            var site = new Site();
            site.LoginAsAdmin();
            Assert.That(Site.Text(site.Get("/web/Default.aspx?PageName=Nope")),
                Does.StartWith("Error:未找到指定的文件!<br>文件路径:/").And.EndWith("/site/web/Portal/Nope"));
        }
    }
}
