using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>245 addgeog.aspx[?GeogID=], a storage location added, or edited under its number.</summary>
    [TestFixture]
    public class AddGeogTests
    {
        [Test]
        public void AddsLocationsAndEditsOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string one = "G" + Guid.NewGuid().ToString("N").Substring(0, 8), two = "G" + Guid.NewGuid().ToString("N").Substring(0, 8);
            StringAssert.StartsWith("<script>window.returnValue='OK';</script>", Save(site, "/addgeog.aspx", one, "一号库房"));
            Save(site, "/addgeog.aspx", two, "二号库房");
            Save(site, "/addgeog.aspx?GeogID=" + two, two, "二号库房东");
            string page = Site.Text(site.Get("/addgeog.aspx?GeogID=" + two));
            StringAssert.Contains("存放地点修改", page);
            StringAssert.Contains("value=\"" + two + "\" readonly=\"true\"", page);
            StringAssert.Contains("value=\"二号库房东\"", page);
            StringAssert.Contains("value=\"一号库房\"", Site.Text(site.Get("/addgeog.aspx?GeogID=" + one)));
        }

        [Test]
        public void ANumberTakenOrAnEmptyNameIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string id = "G" + Guid.NewGuid().ToString("N").Substring(0, 8);
            Save(site, "/addgeog.aspx", id, "三号库房");
            StringAssert.StartsWith("<script>alert('编号重复');</script>", Save(site, "/addgeog.aspx", id, "别的库房"));
            StringAssert.StartsWith("<script>alert('请输入资料');</script>", Save(site, "/addgeog.aspx", id + "x", ""));
        }

        /// <summary>The form posted by its 确定 (a server button: __doPostBack('Button1')).</summary>
        static string Save(Site site, string path, string id, string name)
        {
            var fields = new NameValueCollection { { "Seq_No", id }, { "Name", name }, { "Des", "说明" } };
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1", fields));
        }
    }
}
