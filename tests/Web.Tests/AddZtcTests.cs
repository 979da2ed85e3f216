using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>133 addZTC.aspx[?ZTCID=], a subject term added, or edited under its number.</summary>
    [TestFixture]
    public class AddZtcTests
    {
        [Test]
        public void AddsTermsAndEditsOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string one = Guid.NewGuid().ToString("N").Substring(0, 8), two = Guid.NewGuid().ToString("N").Substring(0, 8);
            StringAssert.StartsWith("<script>window.returnValue='OK';</script>", Save(site, "/addZTC.aspx", one, "经济"));
            Save(site, "/addZTC.aspx", two, "教育");
            Save(site, "/addZTC.aspx?ZTCID=" + two, two, "教育学");
            string page = Site.Text(site.Get("/addZTC.aspx?ZTCID=" + two));
            StringAssert.Contains("主题词修改", page);
            StringAssert.Contains("value=\"" + two + "\" readonly=\"readonly\"", page);
            StringAssert.Contains("value=\"教育学\"", page);
            StringAssert.Contains("value=\"经济\"", Site.Text(site.Get("/addZTC.aspx?ZTCID=" + one)));
        }

        [Test]
        public void ANumberNoTermHasOpensTheFormToAdd()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("增加主题词", Site.Text(site.Get("/addZTC.aspx?ZTCID=" + Guid.NewGuid().ToString("N").Substring(0, 8))));
        }

        [Test]
        public void ATermWithoutItsNameIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.StartsWith("<script>alert('请输入资料');</script>", Save(site, "/addZTC.aspx", "x" + Guid.NewGuid().ToString("N").Substring(0, 8), ""));
        }

        /// <summary>The form posted by its 确定 (a server button: __doPostBack('OK')), the number read-only when editing is posted too.</summary>
        internal static string Save(Site site, string path, string id, string name)
        {
            var fields = new NameValueCollection { { "Seq_No", id }, { "Name", name }, { "FWC", "范围" }, { "FLC", "F1" }, { "Des", "说明" } };
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "OK", fields));
        }
    }
}
