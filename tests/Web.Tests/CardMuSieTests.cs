using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>089 Property/Card_MuSie.aspx?CID=&amp;Kind=, the display style of a category's cards (131's 显示样式): the fields Card_TZH shows.</summary>
    [TestFixture]
    public class CardMuSieTests
    {
        [Test]
        public void TheFieldsOfTheCategorysStyleAreTheOnesItsEntriesShow()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long category = CardTjbTests.Category();
            long cid = PropertyTestTests.NewEntry(site, category, out _);
            StringAssert.Contains("window.returnValue='显示样式的修改下次显示时才有效!'", Post(site, category, "Subject,Author", "RbSv2"));
            Assert.AreEqual(2, Labels(site, cid));
            // The entry's own dialog shows the category's style (上级样式); emptied there, the category's style goes.
            StringAssert.IsMatch("id=\"RbSv1\"[^>]*checked=\"checked\"", Site.Text(site.Get(Dialog(cid))));
            Post(site, cid, "", "RbSv1");
            Assert.AreEqual(23, Labels(site, cid));
        }

        static string Dialog(long cid) { return "/Property/Card_MuSie.aspx?CID=" + cid + "&Kind=0"; }

        /// <summary>Posts the dialog as its 确定 does: the fields shown, comma-separated (none: 删除样式), whose style (RbSv1 the folder's, RbSv2 its own).</summary>
        static string Post(Site site, long cid, string fields, string whose)
        {
            return Site.Text(site.PostBack(Dialog(cid), Site.Text(site.Get(Dialog(cid))), "sItem", fields, new NameValueCollection { { "Sv", whose }, { "on", "Rbon1" } }));
        }

        static int Labels(Site site, long cid) { return Regex.Matches(Site.Text(site.Get("/Property/Card_TZH.aspx?ItemID=" + cid)), "id=\"Lab\\w+\">").Count; }
    }
}
