using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 277 PromptInfo/PromptInfoService.aspx?CID=&amp;Id=: a reminder's details, reached from its receiver's desktop
    /// (258's 提醒 link, Id the reminder's), 不再提醒 ends it (and its desktop step).
    /// </summary>
    [TestFixture]
    public class PromptInfoServiceTests
    {
        [Test]
        public void ShowsTheReminderFromTheDesktopAndEndsIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int uid = Data.Register("pw", out string name);
            // A file uploaded (325) takes the level of a file given none, which the page names.
            long file = UpdatafileTests.Upload(site, AddCategoryTests.Category(site), "提醒详情.txt", new byte[] { 65 });
            string set = "/PromptInfo/PromptInfoSet.aspx?CID=" + file;
            var fields = new NameValueCollection { { "TextArea1", "用户" + name + "##" }, { "TXZQ", "9" }, { "StDate", DateTime.Now.ToString("yyyy-MM-dd") }, { "StTime", "0:00" },
                                                   { "EndDate", DateTime.Now.AddDays(30).ToString("yyyy-MM-dd") }, { "EndTime", "18:00" }, { "Des", "归还档案" } };
            site.PostBack(set, Site.Text(site.Get(set)), "Button1", "确定", fields).Close();
            var user = new Site();
            user.Login(name, "pw");
            using (Data.SysPara("MisAllCtrl", "0"))
            using (Data.SysPara("MisInfoBox", "1"))
            using (Data.SysPara("MisMailBox", "1"))
            {
                string desktop = "/MisFrame/" + HttpUtility.HtmlDecode(Regex.Match(Site.Text(user.Get("/MisFrame/manage.aspx")), "src=\"(personal_In\\.aspx\\?[^\"]*)\"").Groups[1].Value);
                string path = "/PromptInfo/" + HttpUtility.HtmlDecode(Regex.Match(Site.Text(user.Get(desktop)), "href='../PromptInfo/(PromptInfoService\\.aspx\\?[^']*CID=" + file + "&[^']*)'").Groups[1].Value);
                string page = Site.Text(user.Get(path));
                StringAssert.Contains("仅提醒一次", page);
                StringAssert.Contains("<span id=\"MiJi\">普通</span>", page);
                StringAssert.Contains("归还档案</textarea>", page);
                StringAssert.Contains("window.close()", Site.Text(user.PostBack(path, page, "Button1", "确定", new NameValueCollection { { "Select1", "3" } })));
                StringAssert.DoesNotContain("CID=" + file + "&", Site.Text(user.Get(desktop)));
            }
            StringAssert.DoesNotContain("[修改]", Site.Text(site.Get(set)));
        }
    }
}
