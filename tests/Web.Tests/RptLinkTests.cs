using System;
using System.Collections.Specialized;
using System.Net;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>141 File/RptLink.aspx?CID=, an entry's report templates linked, changed, deleted; 158 Print/TbPrint.aspx?PID= offers them.</summary>
    [TestFixture]
    public class RptLinkTests
    {
        [Test]
        public void ATemplateIsLinkedChangedOfferedAndDeleted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long tpl = Convert.ToInt64(Data.AddCategory(Data.Templates("#RptTpls"), "借阅表", "", suffix: "#Tpls").Rows[0]["ID"]);
            long cid = Convert.ToInt64(Data.AddCategory(0, "报表" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]);
            long child = Convert.ToInt64(Data.AddCategory(cid, "下级", "").Rows[0]["ID"]);
            string path = "/File/RptLink.aspx?CID=" + cid;
            string page = Site.Text(site.Get(path));
            page = Site.Text(site.PostBack(path, page, "Button4", "", new NameValueCollection { { "RtpID", tpl.ToString() } }));
            StringAssert.Contains("alert('连接成功!')", page);
            string idx = Regex.Match(page, @"借阅表</td><td>(\d+)</td>").Groups[1].Value;
            Assert.IsNotEmpty(idx, page);

            page = Site.Text(site.PostBack(path, page, "Button1", "修改", new NameValueCollection { { "RtpID2", idx }, { "Text1", "借阅统计表" }, { "Text2", "" }, { "Text3", "每月" }, { "Text4", "x" } }));
            StringAssert.Contains("alert('修改失败!')", page);
            page = Site.Text(site.PostBack(path, page, "Button1", "修改", new NameValueCollection { { "RtpID2", idx }, { "Text1", "借阅统计表" }, { "Text2", "" }, { "Text3", "每月" }, { "Text4", "1" } }));
            StringAssert.Contains("alert('修改成功!')", page);
            StringAssert.Contains("借阅统计表</td><td>" + idx + "</td>", page);

            // The entry below offers the link made above it: the print dialog, and its own list (with the path it was made at).
            string print = Site.Text(site.Get("/Print/TbPrint.aspx?PID=" + child));
            StringAssert.Contains("借阅统计表", print);
            StringAssert.Contains("selclick(" + idx + ")", print);
            StringAssert.Contains("该表格连接在[", Site.Text(site.Get("/File/RptLink.aspx?CID=" + child)));

            page = Site.Text(site.PostBack(path, page, "Button2", "", new NameValueCollection { { "RtpID", idx } }));
            StringAssert.Contains("alert('删除成功!')", page);
            StringAssert.DoesNotContain("借阅统计表", Site.Text(site.Get("/Print/TbPrint.aspx?PID=" + child)));
        }

        [Test]
        public void DeletingTheOnlyLinkOfTheLastPageShowsThePageBefore()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Convert.ToInt64(Data.AddCategory(0, "报表" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]);
            string path = "/File/RptLink.aspx?CID=" + cid;
            string page = Site.Text(site.Get(path));
            for (int i = 1; i <= 11; i++)
            {
                long tpl = Convert.ToInt64(Data.AddCategory(Data.Templates("#RptTpls"), "分页表" + i, "", suffix: "#Tpls").Rows[0]["ID"]);
                page = Site.Text(site.PostBack(path, page, "Button4", "", new NameValueCollection { { "RtpID", tpl.ToString() } }));
            }
            page = Site.Text(site.PostBack(path, page, "__EVENTTARGET", Regex.Match(page, @"__doPostBack\(&#39;(DataGrid3\$[^&]+)&#39;,&#39;&#39;\)"">&gt;<").Groups[1].Value));
            StringAssert.Contains("分页表11</td>", page);
            page = Site.Text(site.PostBack(path, page, "__EVENTTARGET", Regex.Match(page, @"__doPostBack\(&#39;(DataGrid3\$[^&]+)&#39;,&#39;&#39;\)""[^>]*>删除<").Groups[1].Value));
            StringAssert.Contains("alert('删除成功!')", page);
            StringAssert.Contains("分页表10</td>", page);
            StringAssert.DoesNotContain("分页表11</td>", page);
        }

        [Test]
        public void AnEmptyTemplateFolderIsToldOnceARequest()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long empty = Convert.ToInt64(Data.AddCategory(Data.Templates("#RptTpls"), "空类", "").Rows[0]["ID"]);
            string path = "/File/RptLink.aspx?CID=" + empty;
            string page = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button3", "", new NameValueCollection { { "CID", empty.ToString() } }));
            page = Site.Text(site.PostBack(path, page, "__EVENTTARGET", "LinkButton1"));
            Assert.AreEqual(1, Regex.Matches(page, "没有可显示的文件").Count, page);
        }

        [Test]
        public void ThePrintDialogOpensWithoutAnEntry()
        {
            var site = new Site();
            site.LoginAsAdmin();
            Assert.AreEqual(HttpStatusCode.OK, site.Get("/Print/TbPrint.aspx").StatusCode);
        }
    }
}
