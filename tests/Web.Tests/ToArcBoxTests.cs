using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>071 File/ToArcBox.aspx?CIDs=, 131's 移入预归档: the entries go into the pre-archive box (system parameter gARCpreID).</summary>
    [TestFixture]
    public class ToArcBoxTests
    {
        static long Folder(string name) { return Convert.ToInt64(Data.AddCategory(0, name, "").Rows[0]["ID"]); }

        static string Move(Site site, string ids)
        {
            string path = "/File/ToArcBox.aspx?CIDs=" + ids + "&SV=127.0.0.1,1433&DB=quatatix";
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button1", "确定"));
        }

        static object Parent(long id) { return ProImageTests.Sql("select PID from Catalog where ID = " + id); }

        [Test]
        public void TwoEntriesGoIntoTheBox()
        {
            long box = Folder("预归档"), from = Folder("办"), a = Data.AddFile(from, "甲"), b = Data.AddFile(from, "乙");
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("ToArcBox.aspx?CIDs=", Site.Text(site.Get("/FileList/FileList.aspx")));
            using (Data.SysPara("gARCpreID", box.ToString()))
                StringAssert.Contains("window.dialogArguments.GetRightWindow().document.forms[0].submit();", Move(site, a + "," + b));
            Assert.AreEqual(box, Parent(a));
            Assert.AreEqual(box, Parent(b));
        }

        [Test]
        public void TheBoxIsNotMovedIntoItself()
        {
            long box = Folder("预归档"), a = Data.AddFile(Folder("办"), "甲");
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("gARCpreID", box.ToString())) Move(site, box + "," + a);
            Assert.IsNull(Parent(box));
            Assert.AreEqual(box, Parent(a));
        }
    }
}
