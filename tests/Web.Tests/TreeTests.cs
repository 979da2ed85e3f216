using System;
using System.Net;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// The main frame's left frame (MisFrame/left.aspx, a frameset whose first frame is MisFrame/tree.aspx) and
    /// the catalog tree it shows (Control/MisTree/MisTreeView.ascx): the network, the server, its databases, the categories.
    /// </summary>
    [TestFixture]
    public class TreeTests
    {
        const string Where = "sv=\"127.0.0.1,1433\" db=\"quatatix\"";

        static Site LoggedIn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            return site;
        }

        static string Node(long id, string text, string cls = "")
        {
            return "<a id=\"" + id + "\" " + Where + cls + " target=\"right\" href=\"" + Site.Dir + "/MisFrame/RightPage.aspx?Id=" + id +
                   "&amp;SV=127.0.0.1%2c1433&amp;DB=quatatix\" onclick=\"MisTree_Click(this);\" oncontextmenu=\"return MisTreeView1_Menu(this);\">" + text + "</a>";
        }

        [Test]
        public void TheTreeListsTheServerTheDatabaseAndTheCategoriesThatOpenInTheRightFrame()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 8);
            long top = Convert.ToInt64(Data.AddCategory(0, "档案" + name, "").Rows[0]["ID"]);
            long year = Convert.ToInt64(Data.AddCategory(top, "年度" + name, "").Rows[0]["ID"]);
            Data.AddFile(top, "报告" + name);
            var site = LoggedIn();
            string page = Site.Text(site.Get("/MisFrame/tree.aspx"));
            StringAssert.Contains(Node(-2, "整个网络") + "<ul><li>" + Node(-1, "127.0.0.1,1433") + "<ul><li>", page);
            StringAssert.Contains("</li><li>" + Node(0, "quatatix") + "<ul>", page); // after the public site's database, mingcheng
            StringAssert.Contains(Node(top, "档案" + name) + "<ul style=\"display:none\"><li>" + Node(year, "年度" + name) + "</li></ul>", page);
            StringAssert.DoesNotContain("报告" + name, page);
            using (HttpWebResponse r = site.Get("/MisFrame/RightPage.aspx?Id=" + year + "&SV=127.0.0.1%2c1433&DB=quatatix"))
                Assert.AreEqual(Site.Dir + "/File/Filelist.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=" + year, r.Headers["Location"]);
        }

        [Test]
        public void ACategoryShownAfterAChangeIsSelectedWithTheListsDownToItOpen()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 8);
            long top = Convert.ToInt64(Data.AddCategory(0, "档案" + name, "").Rows[0]["ID"]);
            long year = Convert.ToInt64(Data.AddCategory(top, "年度" + name, "").Rows[0]["ID"]);
            string page = Site.Text(LoggedIn().Get("/MisFrame/tree.aspx?ShowCat=" + year));
            StringAssert.Contains(Node(top, "档案" + name) + "<ul><li>" + Node(year, "年度" + name, " class=\"sel\"") + "</li></ul>", page);
            // The dialogs under /File/ (284, 335, 336, 116) call subHide: it asks for the tree at its own path, not against their folder.
            StringAssert.Contains("location.replace(location.pathname + \"?ShowCat=\" + PID);", page);
        }

        [Test]
        public void ANodesContextMenuAsksRightMenuAndItsNewFolderOpensTheAddDialogUnderTheNode()
        {
            string name = "档案" + Guid.NewGuid().ToString("N").Substring(0, 8);
            long top = Convert.ToInt64(Data.AddCategory(0, name, "").Rows[0]["ID"]);
            var site = LoggedIn();
            string page = Site.Text(site.Get("/MisFrame/tree.aspx"));
            StringAssert.Contains("function MisTreeView1_Menu(el) { RightMenu(el);", page);
            StringAssert.Contains("x.open(\"POST\", \"rightmenu.aspx\", false);", page);
            var dialog = Regex.Match(page, "if \\(no == 45\\) showModalDialog\\(\"([^\"]+)\" \\+ id \\+ \"&suf=\" \\+ \\(id > 0 \\? \"(\\w+)\"").Groups;
            string add = Site.Text(site.Get("/MisFrame/" + dialog[1].Value + top + "&suf=" + dialog[2].Value));
            StringAssert.Contains("<span id=\"Path\">\\" + name + "</span>", add);
            StringAssert.Contains("<input value=\"#Category\" id=\"Radio2\" type=\"radio\" name=\"Suffix\" checked=\"checked\" />", add);
        }

        [Test]
        public void NewFileAndUploadOpenTheirDialogsOnTheNodeAndTheNewFilesCard()
        {
            string name = "档案" + Guid.NewGuid().ToString("N").Substring(0, 8);
            long top = Convert.ToInt64(Data.AddCategory(0, name, "").Rows[0]["ID"]);
            var site = LoggedIn();
            string page = Site.Text(site.Get("/MisFrame/tree.aspx"));
            var add = Regex.Match(page, "if \\(no == 46\\) \\{ var r = showModalDialog\\(\"([^\"]+)\" \\+ id, .*?; if \\(r\\) window.open\\(\"([^\"]+)\" \\+ r").Groups;
            StringAssert.Contains("\\" + name + "</td>", Site.Text(site.Get("/MisFrame/" + add[1].Value + top)));
            Assert.AreEqual("../Property/mireMexCards.aspx?ItemID=", add[2].Value);
            string upload = Regex.Match(page, "if \\(no == 102\\) showModalDialog\\(\"([^\"]+)\" \\+ id, top.right").Groups[1].Value;
            string path = Site.Follow("/MisFrame/" + upload + top, site.Get("/MisFrame/" + upload + top));
            StringAssert.Contains("<span id=\"Path\">\\" + name + "</span>", Site.Text(site.Get(path)));
        }

        [Test]
        public void TheMainFramesLeftFrameHoldsTheFunctionsThePagesCall()
        {
            var site = LoggedIn();
            StringAssert.Contains("<frame id=\"left\" name=\"left\" src=\"left.aspx\"", Site.Text(site.Get("/MisFrame/manage.aspx")));
            string left = Site.Text(site.Get("/MisFrame/left.aspx"));
            StringAssert.Contains("function rWDesc(desc)", left);
            string tree = Regex.Match(left, "<frame name=\"tree\" src=\"([^\"]+)\"").Groups[1].Value;
            string page = Site.Text(site.Get("/MisFrame/" + tree));
            foreach (string f in new[] { "function ClickFileTitle(CID, SV, DB)", "function subHide(PID, SV, DB)", "function AddTreeNode(PID, SV, DB, Type)", "function MisTree_Sel()" })
                StringAssert.Contains(f, page);
        }
    }
}
