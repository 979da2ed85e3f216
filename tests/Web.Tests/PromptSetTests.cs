using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>292 PromptInfo/PromptSet.aspx?CID=&amp;Id=: a reminder changed (the list's and 277's [修改]); no recipient refused.</summary>
    [TestFixture]
    public class PromptSetTests
    {
        [Test]
        public void ChangesTheReminderAndRefusesNoRecipient()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "提醒修改");
            string set = "/PromptInfo/PromptInfoSet.aspx?CID=" + file;
            var fields = new NameValueCollection { { "TextArea1", "系统管理员##" }, { "TXZQ", "9" }, { "StDate", "2030-1-1" }, { "StTime", "9:00" },
                                                   { "EndDate", "2030-2-1" }, { "EndTime", "18:00" }, { "Des", "一" } };
            site.PostBack(set, Site.Text(site.Get(set)), "Button1", "确定", fields).Close();
            string id = Regex.Match(Site.Text(site.Get(set)), "Id=(\\d+)").Groups[1].Value;
            string path = "/PromptInfo/PromptSet.aspx?CID=" + file + "&Id=" + id, page = Site.Text(site.Get(path));
            StringAssert.Contains("value=\"系统管理员\"", page);
            StringAssert.Contains("alert('没有提醒人')", Site.Text(site.PostBack(path, page, "Button1", "确定", new NameValueCollection { { "text1", "" } })));
            StringAssert.Contains("window.returnValue='OK'", Site.Text(site.PostBack(path, page, "Button1", "确定", new NameValueCollection { { "text1", "系统管理员" }, { "TXZQ", "3" }, { "StDate", "2030-1-1" }, { "StTime", "9:00" },
                                                                                      { "EndDate", "2030-2-1" }, { "EndTime", "18:00" }, { "Des", "二" } })));
            page = Site.Text(site.Get("/PromptInfo/PromptInfoService.aspx?CID=" + file + "&ID=" + id));
            StringAssert.Contains("每月提醒", page);
            StringAssert.Contains("二</textarea>", page);
        }
    }
}
