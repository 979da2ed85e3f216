using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>219 Property/Card_OW.aspx, the 描述 tab of a person, unit, asset or goods entry's card.</summary>
    [TestFixture]
    public class CardOwTests
    {
        [Test]
        public void APersonsDescriptionsAreChosenOnTheLeft()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = PropertyTestTests.NewEntry(site, PropertyTestTests.GoodsFolder(), out _);
            string page = Site.Text(site.Get("/Property/Card_OW.aspx?CID=" + cid + "&Card=1&RIG=True"));
            StringAssert.Contains("src=\"ImgPhoto.aspx?CID=" + cid + "&amp;TAB=files\"", page);
            StringAssert.Contains("家庭社会", page);
            // A choice loads its description in the frame.
            StringAssert.Contains("onclick=\"Rdchange(&#39;personjt&#39;)\"", page);
            StringAssert.Contains("javascript:fGhzw(&#39;Card_ZW.aspx?CID=" + cid + "&amp;TAB=&#39;)", page);
        }
    }
}
