using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>Blog/ExchangeZone.aspx?CID= (written), a box's exchange-zone topics: 088's and 259's 更多, 159's 返回.</summary>
    [TestFixture]
    public class ExchangeZoneTests
    {
        [Test]
        public void ListsTheTopicsAndTheTopicsReturnComesBack()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long org = Convert.ToInt64(Data.AddCategory(0, "话题部门", "mireMexOrg").Rows[0]["ID"]);
            long zone = Convert.ToInt64(Data.AddCategory(org, "讨论区", "mireMexOrgComm").Rows[0]["ID"]);
            long one = Data.AddFile(zone, "话题一"), two = Data.AddFile(zone, "话题二");
            StringAssert.Contains("<a href='../Blog/ExchangeZone.aspx?CID=" + org + "'", Site.Text(site.Get("/MisFrame/organization.aspx?CID=" + org)));
            string page = Site.Text(site.Get("/Blog/ExchangeZone.aspx?CID=" + org));
            StringAssert.Contains("讨论区", page);
            StringAssert.Contains("<a href=\"ZoneMain.aspx?CID=" + one + "\">话题一</a>", page);
            StringAssert.Contains("<a href=\"ZoneMain.aspx?CID=" + two + "\">话题二</a>", page);
            string path = "/Blog/ZoneMain.aspx?CID=" + two;
            var back = site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "ReToBlog");
            StringAssert.EndsWith("/Blog/ExchangeZone.aspx?CID=" + org, back.Headers["Location"]);
            back.Close();
        }
    }
}
