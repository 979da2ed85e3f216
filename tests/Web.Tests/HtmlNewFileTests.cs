using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>046's 新建 and 332's 网页文件, File/mireMexHtmlNewFile.aspx?ID=: a new HTML file, its title and page, in folder ID; no title, an alert.</summary>
    [TestFixture]
    public class HtmlNewFileTests
    {
        /// <summary>Writes the HTML file <paramref name="title"/> in <paramref name="folder"/> through the page, as its 保存 posts it; gives its ID as 027's list shows it.</summary>
        internal static long Write(Site site, long folder, string title, string html)
        {
            string path = "/File/mireMexHtmlNewFile.aspx?ID=" + folder;
            string answer = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button1", "保存",
                new NameValueCollection { { "Subject", title }, { "EditControl1$content", Uri.EscapeDataString(html) } }));
            StringAssert.EndsWith("window.close();</script>", answer);
            return Convert.ToInt64(Regex.Match(Site.Text(site.Get("/File/Filelist.aspx?CID=" + folder)), "cid='(\\d+)' title='路径:[^']*\\\\" + title + "\\.htm").Groups[1].Value);
        }

        [Test]
        public void WritesTheFileInTheFolderGiven()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long box = Convert.ToInt64(Data.AddCategory(0, "博客", "mireMexOrg").Rows[0]["ID"]);
            long arts = Convert.ToInt64(Data.AddCategory(box, "我的文章", "mireMexMyArt").Rows[0]["ID"]);
            StringAssert.Contains("callDialog1(&#39;../file/mireMexHtmlNewFile.aspx?ID=" + arts + "&#39;", Site.Text(site.Get("/Blog/MyArticle_NoText.aspx?CID=" + box)));
            long file = Write(site, arts, "新文章", "<p>新<b>正文</b></p>");
            Assert.AreEqual(".htm", Data.Entry(file)["Suffix"]);
            StringAssert.Contains("<p>新<b>正文</b></p>", System.Text.Encoding.GetEncoding("gb2312").GetString(DownloadTests.Body(site.Get("/file/readfile.aspx?CID=" + file))));
            string page = Site.Text(site.Get("/file/mireMexHtmlNewFile.aspx?ID=" + arts));
            StringAssert.Contains("alert('请输入标题')", Site.Text(site.PostBack("/file/mireMexHtmlNewFile.aspx?ID=" + arts, page, "Button1", "保存")));
        }
    }
}
