using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>192 GeogMap/Add-point.aspx?MapId=&amp;x=&amp;y=, a marker added where the map was clicked (201's 添加标记).</summary>
    [TestFixture]
    public class AddPointTests
    {
        [Test]
        public void AddsMarkersToAMap()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int map = AddMapTests.Upload(site, "标记地图", "m.png");
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            StringAssert.Contains("document.forms[0].submit();parent.closeWin();", Add(site, map, key + "甲", 10, 20));
            Add(site, map, key + "乙", 30, 40);
            string found = site.Ajax("GeogMap_Default,Web", "TurnSeach", "[\"" + key + "\",0]");
            StringAssert.Contains("共找到符合条件的地图标记2个", found);
            StringAssert.Contains(key + "乙", found);
        }

        internal static string Add(Site site, int map, string name, int x, int y)
        {
            string path = "/GeogMap/Add-point.aspx?MapId=" + map + "&x=" + x + "&y=" + y;
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1", new NameValueCollection { { "GeogText", name }, { "Select1", "1" } }));
        }
    }
}
