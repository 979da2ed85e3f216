using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>306 PostManage.aspx: job posts (a name and right bits) added (Button1), changed (Ajax ModPost) and deleted (Button2).</summary>
    [TestFixture]
    public class PostManageTests
    {
        static string Add(Site site, string name)
        {
            string page = Site.Text(site.Get("/PostManage.aspx"));
            return Site.Text(site.PostBack("/PostManage.aspx", page, "__EVENTTARGET", "Button1", new NameValueCollection { { "Post_Name", name }, { "Post_Desc", "说明" + name }, { "Post_RID", "12" }, { "Post_ID", "0" } }));
        }

        static int IdOf(string page, string name) => int.Parse(Regex.Match(HttpUtility.HtmlDecode(page), "Post_Name'\\)\\.value='" + Regex.Escape(name) + "'.*?Post_ID'\\)\\.value=(\\d+)").Groups[1].Value);

        [Test]
        public void APostIsAddedChangedAndDeleted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "岗" + Guid.NewGuid().ToString("N").Substring(0, 6);
            string page = Add(site, name);
            StringAssert.Contains("<td>" + name + "</td><td>说明" + name + "</td><td>12</td>", page);
            int id = IdOf(page, name);
            StringAssert.Contains("\"value\":4", site.Ajax("PostManage,Web", "ModPost", "[\"" + name + "改\",4," + id + ",\"新说明\"]"));
            page = Site.Text(site.Get("/PostManage.aspx"));
            StringAssert.Contains("<td>" + name + "改</td><td>新说明</td><td>4</td>", page);
            page = Site.Text(site.PostBack("/PostManage.aspx", page, "__EVENTTARGET", "Button2", new NameValueCollection { { "Post_ID", id.ToString() } }));
            StringAssert.DoesNotContain(name, page);
        }

        [Test]
        public void ANameTakenIsNotAddedTwice()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "岗" + Guid.NewGuid().ToString("N").Substring(0, 6);
            Add(site, name);
            string page = Add(site, name);
            Assert.AreEqual(1, Regex.Matches(page, "<td>" + name + "</td>").Count);
        }

        [Test]
        public void ANameGivenByARenameIsNotAddedAgain()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "岗" + Guid.NewGuid().ToString("N").Substring(0, 6), renamed = name + "改";
            string page = Add(site, name);
            site.Ajax("PostManage,Web", "ModPost", "[\"" + renamed + "\",4," + IdOf(page, name) + ",\"新说明\"]");
            page = Site.Text(site.PostBack("/PostManage.aspx", page, "__EVENTTARGET", "Button1", new NameValueCollection { { "Post_Name", renamed }, { "Post_Desc", "说明" }, { "Post_RID", "12" }, { "Post_ID", "0" } }));
            Assert.AreEqual(1, Regex.Matches(page, "<td>" + renamed + "</td>").Count);
        }
    }
}
