using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>172 Property/Card_OT.aspx?CID=&amp;Card=, the list tabs of 217's property tabs; fsqd the paper copies, in pages of ten (204's PagesControl).</summary>
    [TestFixture]
    public class CardOtTests
    {
        [Test]
        public void CopiesAddedAreListedTenAPage()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = PropertyTestTests.NewEntry(site, CardTjbTests.Category(), out string cards);
            string tab = "/Property/Card_OT.aspx?CID=" + cid + "&Card=fsqd&RIG=True";
            StringAssert.Contains("lang=\"Card_OT.aspx?CID=" + cid + "&amp;Card=fsqd&amp;RIG=True\"", cards);
            string page = Site.Text(site.PostBack(tab, Site.Text(site.Get(tab)), "ImageButton1.x", "1", new NameValueCollection { { "PSeq", "Add&12" }, { "ImageButton1.y", "1" } }));
            StringAssert.Contains(">12项<", page);
            Assert.AreEqual(10, Regex.Matches(page, ">修改状态<").Count);
            page = Site.Text(site.PostBack(tab, page, "__EVENTTARGET", "PagesControl$Go", new NameValueCollection { { "PagesControl$nPageInde", "1" } }));
            StringAssert.Contains("Card_Pa_Ch.aspx?CID=" + cid + "&amp;Seq=12&#39;", page);
            Assert.AreEqual(2, Regex.Matches(page, ">修改状态<").Count);
        }

        [Test]
        public void RigInTheAddressAddsNoCopiesWithoutTheRightToWrite()
        {
            var admin = new Site();
            admin.LoginAsAdmin();
            long cid = PropertyTestTests.NewEntry(admin, CardTjbTests.Category(), out _);
            string tab = "/Property/Card_OT.aspx?CID=" + cid + "&Card=fsqd&RIG=True";
            Site site = Attendance.NewUser(out int uid);
            Data.AddRight(cid, uid, 12); // reads the entry and its file, writes nothing
            site.PostBack(tab, Site.Text(site.Get(tab)), "ImageButton1.x", "1", new NameValueCollection { { "PSeq", "Add&3" }, { "ImageButton1.y", "1" } }).Close();
            Assert.AreEqual(0, Regex.Matches(Site.Text(admin.Get(tab)), ">修改状态<").Count);
        }
    }
}
