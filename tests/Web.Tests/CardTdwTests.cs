using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>197 Property/Card_TDW.aspx?ItemID=, the standard card of a unit entry: saved when tType is Save.</summary>
    [TestFixture]
    public class CardTdwTests
    {
        [Test]
        public void SavesTheFieldsAndShowsThemAgain()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = Card(site, out string page);
            StringAssert.Contains("<Script>window.parent.isClose++</Script>", Save(site, path, page, "某单位", "北京路1号"));
            page = Site.Text(site.Get(path));
            StringAssert.Contains("value=\"某单位\" name=\"txtSubject\"", page);
            StringAssert.Contains("value=\"北京路1号\" name=\"txtZTC\"", page);
        }

        [Test]
        public void AnEmptySubjectIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = Card(site, out string page);
            StringAssert.StartsWith("<Script>alert('主题不能为空')</Script>", Save(site, path, page, "", "北京路1号"));
            StringAssert.DoesNotContain("北京路1号", Site.Text(site.Get(path)));
        }

        static string Card(Site site, out string page)
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "单位", null).Rows[0]["ID"]);
            string path = "/Property/Card_TDW.aspx?ItemID=" + Data.AddFile(folder, "单位一");
            page = Site.Text(site.Get(path));
            StringAssert.Contains("<span id=\"LabSubject\"", page);
            return path;
        }

        static string Save(Site site, string path, string page, string subject, string address)
        {
            var fields = new NameValueCollection { { "tType", "Save" }, { "txtSubject", subject }, { "txtZTC", address }, { "txtFileDate", "2020-01-02" } };
            return Site.Text(site.PostBack(path, page, "__EVENTTARGET", "", fields));
        }
    }
}
