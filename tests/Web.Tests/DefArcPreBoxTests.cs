using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 312 File/defarcprebox.aspx?CID=, the tree's menu item 39: the folder becomes the default pre-archive box (system
    /// parameter gARCpreID) through the tree's setState, which asks 067's File/setstate.aspx.
    /// </summary>
    [TestFixture]
    public class DefArcPreBoxTests
    {
        /// <summary>The dialog's confirm, then the setState call its script makes, as the tree runs it.</summary>
        public static string Confirm(Site site, string dialog, long folder)
        {
            string tree = Site.Text(site.Get("/MisFrame/tree.aspx"));
            string path = "/MisFrame/" + Regex.Match(tree, "\\b" + dialog + ": \"([^\"]+)\"").Groups[1].Value + "?CID=" + folder;
            string answer = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button1", "确定"));
            var call = Regex.Match(answer, "setState\\(\"([^\"]*)\",\"([^\"]*)\",(\\d+),(\\d+)\\)").Groups;
            string url = Regex.Match(tree, "x.open\\(\"GET\", \"([^\"]+setstate.aspx)\\?").Groups[1].Value;
            Site.Text(site.Get("/MisFrame/" + url + "?SV=" + Uri.EscapeDataString(call[1].Value) + "&DB=" + call[2].Value + "&CID=" + call[3].Value + "&STATE=" + call[4].Value));
            return answer;
        }

        [Test]
        public void TheChosenFolderBecomesThePreArchiveBox()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long first = Convert.ToInt64(Data.AddCategory(0, "预" + name, "").Rows[0]["ID"]), second = Convert.ToInt64(Data.AddCategory(0, "归" + name, "").Rows[0]["ID"]);
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("gARCpreID", ""))
            {
                StringAssert.Contains("<span id=\"Path\">\\预" + name + "</span>", Site.Text(site.Get("/File/defarcprebox.aspx?CID=" + first)));
                StringAssert.Contains("window.dialogArguments.top.left.frames[0];", Confirm(site, "39", first));
                StringAssert.Contains("<td>\\预" + name + "</td>", Site.Text(site.Get("/Property/rootprops.aspx?SV=127.0.0.1%2c1433&DB=quatatix")));
                Confirm(site, "39", second);
                StringAssert.Contains("<td>\\归" + name + "</td>", Site.Text(site.Get("/Property/rootprops.aspx?SV=127.0.0.1%2c1433&DB=quatatix")));
            }
        }
    }
}
