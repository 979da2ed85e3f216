using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>211 Property/Card_TZH.aspx?ItemID=, an entry's property card: its fields posted back are saved.</summary>
    [TestFixture]
    public class CardTzhTests
    {
        [Test]
        public void SavesTheFieldsPostedAndShowsThemAgain()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = Card(site, out string page, "报告");
            StringAssert.Contains("<Script>window.parent.isClose++</Script>", Save(site, path, page, "报告", "张三"));
            page = Site.Text(site.Get(path));
            StringAssert.Contains("value=\"张三\" name=\"txtAuthor\"", page);
            // The subject's box holds it as it is (a browser drops the line break after the tag), to be saved again unchanged.
            StringAssert.Contains(">\r\n报告</textarea>", page);
            StringAssert.Contains("<option selected=\"selected\" value=\"2\">秘密</option>", page);
        }

        [Test]
        public void AnEmptySubjectIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = Card(site, out string page, "报告");
            StringAssert.StartsWith("<Script>alert('主题不能为空')</Script>", Save(site, path, page, "", "李四"));
            StringAssert.Contains("value=\"test\" name=\"txtAuthor\"", Site.Text(site.Get(path)));
        }

        [Test]
        public void SavesTheRelationOfAnEntryWhoseStoredOneHasNoStar()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = Card(site, out string page, "报告");
            long cid = long.Parse(path.Substring(path.IndexOf('=') + 1));
            Data.SetField(cid, "Rela", "1 | #");
            var fields = new NameValueCollection { { "txtSubject", "报告" }, { "txtRela", "0" } };
            StringAssert.Contains("<Script>window.parent.isClose++</Script>", Site.Text(site.PostBack(path, page, "__EVENTTARGET", "", fields)));
            Assert.AreEqual("1 | #0*", Data.Entry(cid)["Rela"]);
        }

        [Test]
        public void NothingIsSavedWithoutTheRightToWrite()
        {
            Site site = Attendance.NewUser(out int uid);
            string path = Card(site, out string page, "报告");
            Data.AddRight(long.Parse(path.Substring(path.IndexOf('=') + 1)), uid, 12); // reads the entry and its file, writes nothing
            Save(site, path, page, "报告", "李四");
            StringAssert.Contains("value=\"test\" name=\"txtAuthor\"", Site.Text(site.Get(path)));
        }

        static string Card(Site site, out string page, string subject)
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "类", null).Rows[0]["ID"]);
            string path = "/Property/Card_TZH.aspx?ItemID=" + Data.AddFile(folder, subject);
            page = Site.Text(site.Get(path));
            return path;
        }

        /// <summary>Posts the card back as its 保存 does, with a subject, an author and the security level 秘密.</summary>
        static string Save(Site site, string path, string page, string subject, string author)
        {
            var fields = new NameValueCollection { { "txtSubject", subject }, { "txtAuthor", author }, { "txtMj", "2" }, { "txtFileDate", "2020-01-02" } };
            return Site.Text(site.PostBack(path, page, "__EVENTTARGET", "", fields));
        }
    }
}
