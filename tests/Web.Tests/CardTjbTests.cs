using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>118 Property/Card_TJB.aspx?ItemID=, the standard card of an archive entry (the 标准属性 frame of 086's card page for kind 0).</summary>
    [TestFixture]
    public class CardTjbTests
    {
        [Test]
        public void TheFieldsSavedAreShownAgain()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long category = Category();
            long cid = PropertyTestTests.NewEntry(site, category, out string cards);
            StringAssert.Contains("src=\"Card_TJB.aspx?ItemID=" + cid + "\"", cards);
            StringAssert.Contains("<Script>window.parent.isClose++</Script>", Save(site, cid, "请示", category));
            string page = Site.Text(site.Get("/Property/Card_TJB.aspx?ItemID=" + cid));
            StringAssert.Contains("value=\"请示\" name=\"txtSubject\"", page);
            StringAssert.Contains("<option selected=\"selected\" value=\"2\">秘密</option>", page);
            StringAssert.Contains("<option selected=\"selected\" value=\"" + category + "\">", page);
        }

        [Test]
        public void AnEmptySubjectIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = PropertyTestTests.NewEntry(site, Category(), out _);
            StringAssert.StartsWith("<Script>alert('主题不能为空')</Script>", Save(site, cid, "", 0));
            StringAssert.Contains("value=\"新建文件\" name=\"txtSubject\"", Site.Text(site.Get("/Property/Card_TJB.aspx?ItemID=" + cid)));
        }

        public static long Category() { return Convert.ToInt64(Data.AddCategory(0, "类" + Guid.NewGuid().ToString("N").Substring(0, 6), null).Rows[0]["ID"]); }

        /// <summary>Posts the card as its 保存 does: the subject, the security level 秘密 and the category <paramref name="related"/> as its relation (0: none).</summary>
        public static string Save(Site site, long cid, string subject, long related)
        {
            string card = "/Property/Card_TJB.aspx?ItemID=" + cid;
            var fields = new NameValueCollection { { "tType", "Save" }, { "txtSubject", subject }, { "txtFileDate", "2021-03-04" }, { "cmdMj", "2" } };
            if (related > 0) fields["cmdRela"] = related.ToString();
            return Site.Text(site.PostBack(card, Site.Text(site.Get(card)), "__EVENTTARGET", "", fields));
        }
    }
}
