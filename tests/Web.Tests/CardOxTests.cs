using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>Property/Card_OX.aspx?CID=, the cards window's 统计 tab: 226's statistics (Property/tjxinxi.aspx).</summary>
    [TestFixture]
    public class CardOxTests
    {
        [Test]
        public void ShowsTheCategorysCounts()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Convert.ToInt64(Data.AddCategory(0, "统计类目", "").Rows[0]["ID"]);
            Data.AddCategory(cid, "案卷1", "", suffix: "#Folder");
            Data.AddCategory(cid, "案卷2", "", suffix: "#Folder");
            string page = Site.Text(site.Get("/Property/Card_OX.aspx?CID=" + cid));
            StringAssert.Contains("<span id=\"Subject\">统计类目</span>", page);
            StringAssert.Contains("<span id=\"FolderCount\">2</span>", page);
            StringAssert.Contains("onclick=\"PrintTotal()\"", page);
        }
    }
}
