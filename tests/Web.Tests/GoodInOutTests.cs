using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>108 Property/GoodInOut.aspx?CID=&amp;Card=JK|LR (172's 进货记录, 领用记录), goods taken in or given out of an entry.</summary>
    [TestFixture]
    public class GoodInOutTests
    {
        static string Save(Site site, long entry, string card, NameValueCollection fields)
        {
            string path = "/Property/GoodInOut.aspx?CID=" + entry + "&Card=" + card;
            string page = Site.Text(site.Get(path));
            return Site.Text(site.PostBack(path, page, "butSubmit", "确定", fields));
        }

        [Test]
        public void TakesInAndGivesOut()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long entry = Data.AddFile(Convert.ToInt64(Data.AddCategory(0, "物品类", null).Rows[0]["ID"]), "打印纸");
            StringAssert.Contains("parent.closeWin();", Save(site, entry, "JK", new NameValueCollection { { "txtNum", "10" }, { "txtUserName", "王五" } }));
            Save(site, entry, "LR", new NameValueCollection { { "txtNum", "3" }, { "txtUserName", "王五" }, { "txtGetPerson", "赵六" } });
            Assert.AreEqual(10, Convert.ToInt32(Data.Entry(entry)["Quantity"]));
            Assert.AreEqual(3, Convert.ToInt32(Data.Entry(entry)["Pages"]));
            StringAssert.Contains("赵六", Site.Text(site.Get("/Property/Card_OT.aspx?CID=" + entry + "&Card=lrjl")));
        }

        [Test]
        public void TheDateTypedInIsTheOneKept()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long entry = Data.AddFile(Convert.ToInt64(Data.AddCategory(0, "物品类", null).Rows[0]["ID"]), "墨盒");
            Save(site, entry, "JK", new NameValueCollection { { "txtNum", "2" }, { "txtUserName", "王五" }, { "txtFileDate", "2019-05-06" } });
            StringAssert.Contains("2019", Site.Text(site.Get("/Property/Card_OT.aspx?CID=" + entry + "&Card=jkjl")));
        }
    }
}
