using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>284 File/moveto.aspx?CID=: an entry moved into the folder chosen in the tree (the hidden field CID).</summary>
    [TestFixture]
    public class MovetoTests
    {
        static long Folder(long under, string name) { return Convert.ToInt64(Data.AddCategory(under, name, "").Rows[0]["ID"]); }

        static string Move(Site site, long id, long to)
        {
            string path = "/File/moveto.aspx?CID=" + id;
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button1", "确定", new NameValueCollection { { "CID", to.ToString() } }));
        }

        [Test]
        public void AFileAndAFolderMoveIntoTheFolderChosen()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long from = Folder(0, "甲" + name), to = Folder(0, "乙" + name), sub = Folder(from, "丙" + name);
            long file = Data.AddFile(from, "报告" + name);
            var site = new Site();
            site.LoginAsAdmin();
            // The main tree's context menu opens it on an entry (移动).
            StringAssert.Contains("showModalDialog(\"../File/moveto.aspx?CID=\" + id, top.right", Site.Text(site.Get("/MisFrame/tree.aspx")));
            StringAssert.Contains("移动: \\甲" + name + "\\报告" + name, Site.Text(site.Get("/File/moveto.aspx?CID=" + file)));
            StringAssert.Contains("top.left.frames[0].subHide(" + file + ",'127.0.0.1,1433','quatatix')", Move(site, file, to));
            Move(site, sub, to);
            StringAssert.Contains("移动: \\乙" + name + "\\报告" + name, Site.Text(site.Get("/File/moveto.aspx?CID=" + file)));
            StringAssert.Contains("移动: \\乙" + name + "\\丙" + name, Site.Text(site.Get("/File/moveto.aspx?CID=" + sub)));
        }

        [Test]
        public void AFolderIsNotMovedIntoItsOwnSubfolder()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long top = Folder(0, "甲" + name), sub = Folder(top, "丙" + name);
            var site = new Site();
            site.LoginAsAdmin();
            Move(site, top, sub);
            StringAssert.Contains("移动: \\甲" + name + "<", Site.Text(site.Get("/File/moveto.aspx?CID=" + top)));
        }
    }
}
