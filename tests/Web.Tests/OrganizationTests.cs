using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>088 MisFrame/organization.aspx?CID=, an organisation's home (107's list links it as File/organization.aspx).</summary>
    [TestFixture]
    public class OrganizationTests
    {
        [Test]
        public void ShowsTheOrganisationsNewsAndExchangeZone()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long org = Convert.ToInt64(Data.AddCategory(0, "研发部", "mireMexOrg").Rows[0]["ID"]);
            long news = Convert.ToInt64(Data.AddCategory(org, "部门新闻", "mireMexOrgNews").Rows[0]["ID"]);
            long zone = Convert.ToInt64(Data.AddCategory(org, "交流区", "mireMexOrgComm").Rows[0]["ID"]);
            Data.AddFile(news, "新闻甲"); Data.AddFile(news, "新闻乙"); Data.AddFile(zone, "话题甲");
            var redirect = site.Get("/File/organization.aspx?CID=" + org);
            StringAssert.EndsWith("/MisFrame/organization.aspx?CID=" + org, redirect.Headers["Location"]);
            string page = Site.Text(site.Get("/MisFrame/organization.aspx?CID=" + org));
            StringAssert.Contains("研发部", page);
            StringAssert.Contains("部门新闻 (2)", page);
            StringAssert.Contains(">新闻甲</a>", page);
            StringAssert.Contains(">新闻乙</a>", page);
            StringAssert.Contains("交流区 (1)", page);
            StringAssert.Contains("Blog/MyArticle.aspx?CID=" + org, page);
        }

        [Test]
        public void WithoutNewsItsMoreLinkIsGrey()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long org = Convert.ToInt64(Data.AddCategory(0, "空部门", "mireMexOrg").Rows[0]["ID"]);
            string page = Site.Text(site.Get("/MisFrame/organization.aspx?CID=" + org));
            StringAssert.Contains("空部门", page);
            StringAssert.DoesNotContain("Blog/MyArticle.aspx", page);
        }

        [Test]
        public void AnotherDatabaseInItsAddressIsNotRead()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long org = Convert.ToInt64(Data.AddCategory(0, "市场部", "mireMexOrg").Rows[0]["ID"]);
            StringAssert.Contains("<span id=\"Cat_Name\">市场部</span>", Site.Text(site.Get("/MisFrame/organization.aspx?SV=127.0.0.1,1433&DB=mingcheng&CID=" + org)));
        }
    }
}
