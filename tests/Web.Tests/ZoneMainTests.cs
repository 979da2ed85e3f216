using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>159 Blog/ZoneMain.aspx?CID=, an exchange-zone topic with its replies; 发表 adds one.</summary>
    [TestFixture]
    public class ZoneMainTests
    {
        [Test]
        public void RepliesAreAddedUnderTheTopic()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long org = Convert.ToInt64(Data.AddCategory(0, "交流部门", "mireMexOrg").Rows[0]["ID"]);
            long zone = Convert.ToInt64(Data.AddCategory(org, "交流区", "mireMexOrgComm").Rows[0]["ID"]);
            long topic = Data.AddFile(zone, "话题");
            string path = "/Blog/ZoneMain.aspx?CID=" + topic;
            foreach (string reply in new[] { "观点一", "观点二" })
            {
                string page = Site.Text(site.Get(path));
                var fields = new NameValueCollection { { "EditControl1$content", Uri.EscapeDataString(reply) }, { "__EVENTARGUMENT", "Click" } };
                site.PostBack(path, page, "__EVENTTARGET", "Button1", fields).Close();
            }
            string shown = Site.Text(site.Get(path));
            StringAssert.Contains("返回交流区", shown);
            StringAssert.Contains("观点一", shown);
            StringAssert.Contains("观点二", shown);
        }
    }
}
