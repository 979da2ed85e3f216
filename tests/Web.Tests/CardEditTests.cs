using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>341 BankCard/CardEdit.aspx?CID=, an entry's fields and its attachments (numbers, titles, dates) edited.</summary>
    [TestFixture]
    public class CardEditTests
    {
        [Test]
        public void SavesTheFieldsAndRenumbersRenamesAndDeletesTheAttachments()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(Convert.ToInt64(Data.AddCategory(0, "卡片", "").Rows[0]["ID"]), "卡片");
            string path = "/BankCard/CardEdit.aspx?CID=" + file;
            foreach (string n in new[] { "一", "二" }) Attach(site, file, "附件" + n);
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("<span id=\"SubjectName\">主题</span>", page);
            StringAssert.Contains("value=\"附件二\"", page);
            // 保存 with the first attachment moved behind the second, and renamed.
            var fields = new NameValueCollection { { "Subject", "改过" }, { "Author", "作者" }, { "FileDate", "2023-01-02" }, { "DataGrid1$ctl01$Seq", "3" }, { "DataGrid1$ctl01$Subject", "附件甲" } };
            using (var r = site.PostBack(path, page, "__EVENTTARGET", "Ext_OK", fields)) Assert.AreEqual(Site.Dir + "/BankCard/CardExt.aspx?CID=" + file, r.Headers["Location"]);
            Assert.AreEqual("改过:作者:2023-01-02", ProImageTests.Sql("select Subject || ':' || Author || ':' || substr(FileDate, 1, 10) from Catalog where ID = " + file));
            Assert.AreEqual("1:附件二,2:附件甲", Attachments(file));
            // A date that is none is refused; 删除 takes the first attachment away.
            page = Site.Text(site.Get(path));
            site.PostBack(path, page, "__EVENTTARGET", "Ext_OK", new NameValueCollection { { "FileDate", "不是日期" } }).Close();
            Assert.AreEqual("2023-01-02", ProImageTests.Sql("select substr(FileDate, 1, 10) from Catalog where ID = " + file));
            site.PostBack(path, page, "__EVENTTARGET", "DataGrid1$ctl01$ctl01").Close();
            Assert.AreEqual("2:附件甲", Attachments(file));
        }

        /// <summary>添加: the attachment dialog it opens (290), a file with that title.</summary>
        static void Attach(Site site, long file, string subject)
        {
            string open = "/file/Append_Attach.aspx?TypeX=File&ItemID=" + file;
            string path = Site.Follow(open, site.Get(open));
            Site.Text(site.PostFile(path, Site.Text(site.Get(path)), "file", "a.txt", new byte[] { 1, 2 }, new NameValueCollection { { "subject", subject } }));
        }

        static object Attachments(long file)
        {
            return ProImageTests.Sql("select group_concat(Sequence || ':' || Subject) from (select * from Files_ExtInfo where ID = " + file + " order by Sequence)");
        }
    }
}
