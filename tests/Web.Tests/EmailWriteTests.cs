using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 323 ProcessMail/emailwrite.aspx?ID=&lt;send box&gt;: an internal mail written (an .htm entry in the box) starts a
    /// process mail, shown by MailView_new.aspx; without a box (ID 0) the page refuses.
    /// </summary>
    [TestFixture]
    public class EmailWriteTests
    {
        [Test]
        public void TheMailIsFiledAndStarted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            long box = Convert.ToInt64(Data.AddCategory(0, "发件箱" + key, "").Rows[0]["ID"]);
            string page = "/ProcessMail/emailwrite.aspx?ID=" + box;
            var fields = new NameValueCollection { { "Subject", "通知" + key }, { "__EVENTTARGET", "Button1" }, { "__EVENTARGUMENT", "Click" } };
            string to = Site.Follow(page, site.PostFile(page, Site.Text(site.Get(page)), "File1", "", new byte[0], fields));
            StringAssert.StartsWith("/ProcessMail/MailView_new.aspx?", to);
            long cid = Convert.ToInt64(System.Web.HttpUtility.ParseQueryString(to.Substring(to.IndexOf('?')))["CID"]);
            Assert.AreEqual("通知" + key, Data.Entry(cid)["Subject"].ToString());
            StringAssert.Contains("你没有发件箱!", Site.Text(site.Get("/ProcessMail/emailwrite.aspx?ID=0")));
        }
    }
}
