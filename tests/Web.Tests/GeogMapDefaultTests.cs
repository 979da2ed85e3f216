using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>201 GeogMap/Default.aspx (GeogMap/), the maps: picked, a marker found, read and deleted, a map deleted.</summary>
    [TestFixture]
    public class GeogMapDefaultTests
    {
        [Test]
        public void ListsPicksAndDeletesMaps()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int one = AddMapTests.Upload(site, "甲地图", "a.png"), two = AddMapTests.Upload(site, "乙地图", "b.png");
            string page = Site.Text(site.Get("/GeogMap/"));
            StringAssert.Contains("<option value=\"" + one + "\">甲地图</option>", page);
            StringAssert.Contains("<option value=\"" + two + "\">乙地图</option>", page);
            // A map picked (SelectChange) posts its MapId: the page frames it.
            StringAssert.Contains("ShowMap.aspx?MapId=" + two, Site.Text(site.PostBack("/GeogMap/Default.aspx", page, "MapId", two.ToString())));
            // 删除地图 (DelMapLink) sends to Default.aspx?DelMapId= the map shown.
            var redirect = site.PostBack("/GeogMap/Default.aspx", page, "__EVENTTARGET", "DelMapLink", new NameValueCollection { { "MapId", one.ToString() } });
            Site.Text(site.Get(Site.Follow("/GeogMap/Default.aspx", redirect)));
            StringAssert.DoesNotContain("<option value=\"" + one + "\">", Site.Text(site.Get("/GeogMap/Default.aspx")));
            StringAssert.Contains("<option value=\"" + two + "\">", Site.Text(site.Get("/GeogMap/Default.aspx")));
        }

        [Test]
        public void AMarkerIsFoundUntilItsMapIsDeleted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int map = AddMapTests.Upload(site, "丙地图", "c.png");
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            AddPointTests.Add(site, map, key + "标记", 5, 6);
            StringAssert.Contains("标记0个", Search(site, "无此" + key));
            StringAssert.Contains("title='丙地图'", Search(site, key.ToUpper()));
            Site.Text(site.Get("/GeogMap/Default.aspx?DelMapId=" + map));
            StringAssert.Contains("标记0个", Search(site, key));
        }

        static string Search(Site site, string key) => site.Ajax("GeogMap_Default,Web", "TurnSeach", "[\"" + key + "\",0]");
    }
}
