using System;
using System.Collections.Specialized;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>125 MisFrame/HtmlFile.aspx?Title=&amp;cid=, a rich-text (HTML) entry in the HTML editor (331), saved with its pictures.</summary>
    [TestFixture]
    public class HtmlFileTests
    {
        [Test]
        public void ShowsAndSavesTheHtmlOfEachEntry()
        {
            var site = new Site();
            site.LoginAsAdmin();
            foreach (string body in new[] { "<p>简介 <b>一</b></p>", "<p>简介二</p>" })
            {
                long cid = Data.AddFile(0, "组织");
                StringAssert.StartsWith("<script>window.dialogArguments.document.forms[0].submit();", Save(site, cid, body));
                string page = Site.Text(site.Get(Path(cid)));
                StringAssert.Contains("<title>简介编辑</title>", page);
                StringAssert.Contains(">" + HttpUtility.HtmlEncode(body) + "</textarea>", page);
            }
        }

        [Test]
        public void OpenedFromAUsersPageItOnlyClosesAfterTheSave()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Data.AddFile(0, "感言");
            StringAssert.StartsWith("<script>window.close();</script>", Save(site, cid, "<p>x</p>", "&XType=usm"));
        }

        public static string Path(long cid, string more = "") { return "/MisFrame/HtmlFile.aspx?Title=" + Uri.EscapeDataString("简介编辑") + "&cid=" + cid + more; }

        /// <summary>保存: the editor's HTML (URL-coded into its text box by AttachSubmit) and the button's postback (argument Click).</summary>
        public static string Save(Site site, long cid, string body, string more = "")
        {
            string page = Site.Text(site.Get(Path(cid, more)));
            var fields = new NameValueCollection { { "EditControl1$content", Uri.EscapeDataString(body) }, { "__EVENTARGUMENT", "Click" } };
            return Site.Text(site.PostBack(Path(cid, more), page, "__EVENTTARGET", "Button1", fields));
        }
    }
}
