using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>165 File/InputTier_Sequence.aspx?CID=, an entry's sequence number (131's 顺序), its folder's entries numbered anew.</summary>
    [TestFixture]
    public class InputTierSequenceTests
    {
        [Test]
        public void TheEntryTakesItsPlaceAndTheOthersMove()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = CardTjbTests.Category();
            long first = PropertyTestTests.NewEntry(site, folder, out _), second = PropertyTestTests.NewEntry(site, folder, out _);
            StringAssert.Contains("window.returnValue='True'", Set(site, second, "1"));
            Assert.AreEqual(new[] { 1, 2 }, new[] { Sequence(first), Sequence(second) });
            Set(site, first, "2");
            Assert.AreEqual(new[] { 2, 1 }, new[] { Sequence(first), Sequence(second) });
        }

        [Test]
        public void ANumberThatIsNoneChangesNothing()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = PropertyTestTests.NewEntry(site, CardTjbTests.Category(), out _);
            StringAssert.Contains("<td>顺序号</td><td>0</td>", Set(site, cid, "abc"));
            Assert.AreEqual(0, Sequence(cid));
        }

        static string Set(Site site, long cid, string number)
        {
            string dialog = "/File/InputTier_Sequence.aspx?CID=" + cid;
            return Site.Text(site.PostBack(dialog, Site.Text(site.Get(dialog)), "__EVENTTARGET", "Button1", new NameValueCollection { { "__EVENTARGUMENT", "Click" }, { "Text1", number } }));
        }

        static int Sequence(long cid) { return System.Convert.ToInt32(Data.Entry(cid)["Tier_Sequence"]); }
    }
}
