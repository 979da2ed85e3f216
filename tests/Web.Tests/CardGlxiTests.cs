using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>182 Property/Card_GLXi.aspx?CID=, an entry's related files (the frame of the cards 118, 197, 200).</summary>
    [TestFixture]
    public class CardGlxiTests
    {
        [Test]
        public void EntriesRelatedToOneCategoryListEachOther()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long category = CardTjbTests.Category();
            long first = PropertyTestTests.NewEntry(site, category, out _), second = PropertyTestTests.NewEntry(site, category, out _);
            CardTjbTests.Save(site, first, "请示", category);
            CardTjbTests.Save(site, second, "批复", category);
            string page = Site.Text(site.Get("/Property/Card_GLXi.aspx?CID=" + first));
            StringAssert.Contains("&#39;" + second + "|0&#39;", page);
            StringAssert.Contains(">批复.htm</a>", page);
            StringAssert.DoesNotContain(">请示.htm</a>", page);
        }

        [Test]
        public void EntriesRelatedToNothingListNone()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long category = AddCategoryTests.Category(site);
            long first = PropertyTestTests.NewEntry(site, category, out _), second = PropertyTestTests.NewEntry(site, category, out _);
            CardTjbTests.Save(site, first, "请示", 0);
            CardTjbTests.Save(site, second, "批复", 0);
            StringAssert.DoesNotContain("|0&#39;", Site.Text(site.Get("/Property/Card_GLXi.aspx?CID=" + first)));
        }
    }
}
