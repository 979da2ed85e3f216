using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 252 MisFrame/addserver.aspx and 366 MisFrame/AddDatabase.aspx, the tree's 添加服务器 (the network) and 添加数据库 (a server):
    /// the node added to the tree, its description kept.
    /// </summary>
    [TestFixture]
    public class AddServerTests
    {
        [Test]
        public void TheTreeOffersBothDialogs()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string tree = Site.Text(site.Get("/MisFrame/tree.aspx"));
            StringAssert.Contains("showModalDialog(\"addserver.aspx\", window", tree);
            StringAssert.Contains("showModalDialog(\"AddDatabase.aspx?SV=\"", tree);
        }

        [Test]
        public void AServerIsAddedWithItsDescription()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "SV" + System.Guid.NewGuid().ToString("N").Substring(0, 6);
            string page = Site.Text(site.Get("/MisFrame/addserver.aspx"));
            StringAssert.Contains("整个网络", page);
            string answer = Site.Text(site.PostBack("/MisFrame/addserver.aspx", page, "Submit1", "确定", new NameValueCollection { { "ServerN", name }, { "Description", "second" } }));
            StringAssert.Contains("window.dialogArguments.top.left.frames[0].AddTreeNode(-2,'" + name + "','quatatix',-2);", answer);
            // 366's dialog on the new server names it by its description.
            StringAssert.Contains("\\ second", Site.Text(site.Get("/MisFrame/AddDatabase.aspx?SV=" + name)));
        }

        [Test]
        public void AServerWithoutADescriptionIsShownByItsNameAndOneNotAddedIsNone()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "SV" + System.Guid.NewGuid().ToString("N").Substring(0, 6), other = "SV" + System.Guid.NewGuid().ToString("N").Substring(0, 6);
            string page = Site.Text(site.Get("/MisFrame/addserver.aspx"));
            site.PostBack("/MisFrame/addserver.aspx", page, "Submit1", "确定", new NameValueCollection { { "ServerN", name }, { "Description", "" } }).Close();
            StringAssert.Contains("整个网络 \\ " + name + "</td>", Site.Text(site.Get("/MisFrame/AddDatabase.aspx?SV=" + name)));
            StringAssert.DoesNotContain("\\ " + other, Site.Text(site.Get("/MisFrame/AddDatabase.aspx?SV=" + other)));
        }

        [Test]
        public void ADatabaseOfTheServerIsAddedWithItsDescription()
        {
            var site = new Site();
            site.LoginAsAdmin();
            const string Page = "/MisFrame/AddDatabase.aspx?SV=127.0.0.1,1433";
            string page = Site.Text(site.Get(Page));
            StringAssert.Contains("<option value=\"quatatix2\">quatatix2</option>", page);
            string answer = Site.Text(site.PostBack(Page, page, "Submit1", "确定", new NameValueCollection { { "Select1", "quatatix2" }, { "Description", "receiving" } }));
            StringAssert.Contains("AddTreeNode(-1,'127.0.0.1\\u002c1433','quatatix2',-1);", answer);
            StringAssert.Contains("misServer.aspx?Sv=127.0.0.1\\u00252c1433", answer);
            StringAssert.Contains("receiving", Site.Text(site.Get("/MisFrame/misServer.aspx?Sv=127.0.0.1%2c1433")));
        }
    }
}
