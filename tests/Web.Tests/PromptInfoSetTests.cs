using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>232 PromptInfo/PromptInfoSet.aspx?CID=: a file's reminders set (recipients Name#Tel#, as its 确定 sends them; period, SMS) and listed.</summary>
    [TestFixture]
    public class PromptInfoSetTests
    {
        [Test]
        public void AddsAReminderPerRecipientAndListsThem()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "提醒文件");
            string path = "/PromptInfo/PromptInfoSet.aspx?CID=" + file, page = Site.Text(site.Get(path));
            StringAssert.Contains("提醒文件", page);
            var fields = new NameValueCollection { { "TextArea1", "系统管理员#13900000001#,没有此人,匿名用户##" }, { "TXZQ", "1" }, { "StDate", "2030-1-1" }, { "StTime", "9:00" },
                                                   { "EndDate", "2030-2-1" }, { "EndTime", "18:00" }, { "SMS", "on" }, { "Des", "请阅" } };
            StringAssert.Contains("window.close()", Site.Text(site.PostBack(path, page, "Button1", "确定", fields)));
            page = Site.Text(site.Get(path));
            StringAssert.Contains("系统管理员 | ", page);
            StringAssert.Contains("匿名用户 | ", page);
            StringAssert.Contains("每天提醒", page);
            Assert.AreEqual(2, System.Text.RegularExpressions.Regex.Matches(page, "\\[修改\\]").Count);
        }

        [Test]
        public void ADateThatIsNoDateIsAskedAgainAndNoReminderAdded()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/PromptInfo/PromptInfoSet.aspx?CID=" + Data.AddFile(0, "提醒文件"), page = Site.Text(site.Get(path));
            var fields = new NameValueCollection { { "TextArea1", "系统管理员#13900000001#" }, { "TXZQ", "1" }, { "StDate", "2030-1-32" }, { "StTime", "9:00" },
                                                   { "EndDate", "2030-2-1" }, { "EndTime", "18:00" }, { "Des", "请阅" } };
            StringAssert.Contains("alert('日期或时间格式不正确')", Site.Text(site.PostBack(path, page, "Button1", "确定", fields)));
            StringAssert.DoesNotContain("[修改]", Site.Text(site.Get(path)));
        }
    }
}
