using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>336 File/ArchiveNoUpdate.aspx?CID=, the tree's menu item 41: an entry's archive number changed, a number already given after a confirm.</summary>
    [TestFixture]
    public class ArchiveNoUpdateTests
    {
        static string Post(Site site, long id, string button, string number)
        {
            string path = "/File/ArchiveNoUpdate.aspx?CID=" + id;
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), button, "确定", new NameValueCollection { { "TextBox1", number } }));
        }

        [Test]
        public void TheNewNumberIsGivenAndAnotherEntrysNumberOnlyAfterAConfirm()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long first = Convert.ToInt64(Data.AddCategory(0, "卷" + name, "").Rows[0]["ID"]), second = Convert.ToInt64(Data.AddCategory(0, "宗" + name, "").Rows[0]["ID"]);
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("top.left.frames[0].subHide(" + first + ",'127.0.0.1,1433','quatatix');", Post(site, first, "Button2", "WS" + name));
            StringAssert.Contains("<span id=\"ArchiveNO\">WS" + name + "</span>", Site.Text(site.Get("/File/ArchiveNoUpdate.aspx?CID=" + first)));
            string page = Post(site, second, "Button2", "WS" + name);
            StringAssert.Contains("if(confirm(\"档号重复，是否继续？\")){document.getElementById(\"Button1\").click();}", page);
            // It clicks 继续 once the whole form is written.
            Assert.Greater(page.IndexOf("if(confirm(", StringComparison.Ordinal), page.IndexOf("</form>", StringComparison.Ordinal));
            Assert.AreEqual("", Data.Entry(second)["ArchiveNo"].ToString());
            Post(site, second, "Button1", "WS" + name);
            Assert.AreEqual("WS" + name, Data.Entry(second)["ArchiveNo"]);
        }

        [Test]
        public void AnEmptyNumberIsRefused()
        {
            long id = Convert.ToInt64(Data.AddCategory(0, "卷" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]);
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.StartsWith("<script>alert('新档号不能为空');</script>", Post(site, id, "Button2", ""));
        }
    }
}
