using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>277 PromptInfo/PromptInfoService.aspx?CID=&amp;ID=: a reminder's details, 不再提醒 ends it (and its desktop step).</summary>
    [TestFixture]
    public class PromptInfoServiceTests
    {
        [Test]
        public void ShowsTheReminderAndEndsIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "提醒详情");
            string set = "/PromptInfo/PromptInfoSet.aspx?CID=" + file;
            var fields = new NameValueCollection { { "TextArea1", "系统管理员#" }, { "TXZQ", "9" }, { "StDate", "2030-1-1" }, { "StTime", "9:00" },
                                                   { "EndDate", "2030-2-1" }, { "EndTime", "18:00" }, { "Des", "归还档案" } };
            site.PostBack(set, Site.Text(site.Get(set)), "Button1", "确定", fields).Close();
            string id = Regex.Match(Site.Text(site.Get(set)), "Id=(\\d+)").Groups[1].Value;
            string path = "/PromptInfo/PromptInfoService.aspx?CID=" + file + "&ID=" + id, page = Site.Text(site.Get(path));
            StringAssert.Contains("仅提醒一次", page);
            StringAssert.Contains("归还档案</textarea>", page);
            StringAssert.Contains("PromptSet.aspx?CID=" + file + "&amp;Id=" + id, page);
            StringAssert.Contains("window.close()", Site.Text(site.PostBack(path, page, "Button1", "确定", new NameValueCollection { { "Select1", "3" } })));
            StringAssert.DoesNotContain("[修改]", Site.Text(site.Get(set)));
        }
    }
}
