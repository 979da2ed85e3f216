using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>GeogMap/ShowMap.aspx?MapId= or ?GeogId= (written), a map with its markers: 201's frame, the cards' 地图.</summary>
    [TestFixture]
    public class ShowMapTests
    {
        [Test]
        public void ShowsAMapWithItsMarkers()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int map = AddMapTests.Upload(site, "仓库图", "w.png"), other = AddMapTests.Upload(site, "别的图", "o.png");
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            AddPointTests.Add(site, map, key + "A区", 10, 20);
            AddPointTests.Add(site, map, key + "B区", 30, 40);
            AddPointTests.Add(site, other, key + "C区", 50, 60);
            string page = Site.Text(site.Get("/GeogMap/ShowMap.aspx?MapId=" + map));
            StringAssert.Contains("仓库图", page);
            StringAssert.Contains("src=\"../File/ReadFile.aspx?CID=0&MapId=" + map + "\"", page);
            StringAssert.Contains("style=\"left:10px;top:20px\" title=\"" + key + "A区\">&#9679;" + key + "A区</span>", page);
            StringAssert.Contains("style=\"left:30px;top:40px\"", page);
            StringAssert.DoesNotContain(key + "C区", page);
            // A card's place: the map of the marker it lies in, that marker marked.
            page = Site.Text(site.Get("/GeogMap/ShowMap.aspx?GeogId=" + Uri.EscapeDataString(key + "B区-3-1")));
            StringAssert.Contains("仓库图", page);
            StringAssert.Contains("class=\"point found\" style=\"left:30px;top:40px\"", page);
            StringAssert.Contains("没有标记无此" + key + "的地图", Site.Text(site.Get("/GeogMap/ShowMap.aspx?GeogId=" + Uri.EscapeDataString("无此" + key))));
        }
    }
}
