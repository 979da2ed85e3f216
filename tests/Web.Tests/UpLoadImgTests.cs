using System;
using System.Collections.Specialized;
using System.IO;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>076 HtmlEdit/UpLoadImg.aspx?Id=, the picture dialog of the HTML editor (331's 图片): the picture into FileTemp, then into the editor.</summary>
    [TestFixture]
    public class UpLoadImgTests
    {
        public static readonly byte[] Png = Convert.FromBase64String("iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mNk+M9QDwADhgGAWjR9awAAAABJRU5ErkJggg==");
        public static readonly byte[] Gif = Convert.FromBase64String("R0lGODlhAQABAIAAAAAAAP///yH5BAEAAAAALAAAAAABAAEAAAIBRAA7");

        [Test]
        public void EachPictureIsInsertedAndSavedWithTheBody()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Data.AddFile(0, "图文");
            string editor = Site.Text(site.Get(HtmlFileTests.Path(cid)));
            string dialog = Regex.Match(editor, "window.open\\('([^']+)'").Groups[1].Value;
            Assert.AreEqual(Site.Dir + "/HtmlEdit/UpLoadImg.aspx?Id=EditControl1_content", dialog);
            string path = Site.Follow(dialog, site.Get(dialog));
            StringAssert.Contains("&UploadID=", path);
            string page = Site.Text(site.Get(path)), body = "";
            foreach (byte[] picture in new[] { Png, Gif })
            {
                string src = Regex.Match(Upload(site, path, page, "图.png", picture), "format\\(\"InsertImage\", \"(\\.\\./FileTemp/\\d+\\.jpg)\"\\)").Groups[1].Value;
                StringAssert.StartsWith("/9j/", Convert.ToBase64String(Bytes(site, new Uri(new Uri(Site.Root + "/HtmlEdit/"), src).PathAndQuery)));
                body += "<img src=\"" + src + "\">";
            }
            HtmlFileTests.Save(site, cid, body);
            MatchCollection links = Regex.Matches(Site.Text(site.Get(HtmlFileTests.Path(cid))), "\\.\\./file/getImgData\\.aspx\\?[^&]+(&amp;[^&\"]+)+");
            Assert.AreEqual(2, links.Count);
            foreach (Match link in links) StringAssert.StartsWith("/9j/", Convert.ToBase64String(Bytes(site, new Uri(new Uri(Site.Root + "/MisFrame/"), HttpUtility.HtmlDecode(HttpUtility.HtmlDecode(link.Value))).PathAndQuery)));
        }

        [Test]
        public void ABodyWithAPictureKeepsItsPlusSigns()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Data.AddFile(0, "图文");
            string path = Site.Follow("/HtmlEdit/UpLoadImg.aspx?Id=EditControl1_content", site.Get("/HtmlEdit/UpLoadImg.aspx?Id=EditControl1_content"));
            string src = Regex.Match(Upload(site, path, Site.Text(site.Get(path)), "图.png", Png), "format\\(\"InsertImage\", \"(\\.\\./FileTemp/\\d+\\.jpg)\"\\)").Groups[1].Value;
            HtmlFileTests.Save(site, cid, "<p>1+1=2</p><img src=\"" + src + "\">");
            string page = Site.Text(site.Get(HtmlFileTests.Path(cid)));
            StringAssert.Contains("getImgData.aspx", page);
            StringAssert.Contains("&lt;p&gt;1+1=2&lt;/p&gt;", page);
        }

        [Test]
        public void WithoutAPictureNothingIsInserted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = Site.Follow("/HtmlEdit/UpLoadImg.aspx?Id=x", site.Get("/HtmlEdit/UpLoadImg.aspx?Id=x"));
            StringAssert.Contains("<div id=\"MesBox\"></div>", Upload(site, path, Site.Text(site.Get(path)), "", new byte[0]));
        }

        static string Upload(Site site, string path, string page, string name, byte[] picture)
        {
            return Site.Text(site.PostFile(path, page, "File1", name, picture, new NameValueCollection { { "Button2", "插入" } }));
        }

        public static byte[] Bytes(Site site, string path)
        {
            using (var response = site.Get(path))
            using (var body = new MemoryStream()) { response.GetResponseStream().CopyTo(body); return body.ToArray(); }
        }
    }
}
