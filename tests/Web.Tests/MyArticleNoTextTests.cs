using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>046 Blog/MyArticle_NoText.aspx?CID=, the titles of a box's articles (its mireMexMyArt or mireMexOrgNews folder), eight a page.</summary>
    [TestFixture]
    public class MyArticleNoTextTests
    {
        [Test]
        public void ListsTheArticleTitles()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long box = Convert.ToInt64(Data.AddCategory(0, "文章主人", "mireMexOrg").Rows[0]["ID"]);
            long arts = Convert.ToInt64(Data.AddCategory(box, "我的文章", "mireMexMyArt").Rows[0]["ID"]);
            Data.AddFile(arts, "文章甲"); Data.AddFile(arts, "文章乙");
            string page = Site.Text(site.Get("/Blog/MyArticle_NoText.aspx?CID=" + box));
            StringAssert.Contains("我的文章", page);
            StringAssert.Contains("文章甲", page);
            StringAssert.Contains("文章乙", page);
        }
    }
}
