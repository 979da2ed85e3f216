using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>330 ProcessMail/ProcessControl.ascx (ProcessMail_ProcessControl), the process of a step that 196's Mail_Send.aspx picks.</summary>
    [TestFixture]
    public class ProcessControlTests
    {
        [Test]
        public void OffersTheStepStatesSixARowTheFirstChosen()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "处理");
            var step = Regex.Match(Site.Follow("/ProcessMail/MailStart.aspx", site.Get("/ProcessMail/MailStart.aspx?type=NewMail&CID=" + mail)), @"BatChID=(\d+).*MailID=(\d+)", RegexOptions.IgnoreCase);
            string page = Site.Text(site.Get("/ProcessMail/Mail_Send.aspx?CID=" + mail + "&BatChID=" + step.Groups[1].Value + "&MailId=" + step.Groups[2].Value));
            string menus = Regex.Match(page, "id=\"ProcessControl1_Menus\">(.*?)</div>", RegexOptions.Singleline).Groups[1].Value;
            StringAssert.Contains("JavaScript:ProcessControl1.SetValue('批示','领导批示')\" title=\"领导批示\">批示</a>", menus);
            StringAssert.Contains("JavaScript:ProcessControl1.SetValue('阅办','阅读并办理')", menus);
            // Only the states 7 to 90 are a step's process: not 提交, the writer's own.
            StringAssert.DoesNotContain("'提交'", menus);
            int cells = Regex.Matches(menus, "<td>").Count;
            Assert.AreEqual((cells + 5) / 6, Regex.Matches(menus, "<tr>").Count);
            Assert.AreEqual(Regex.Matches(menus, "<tr>").Count, Regex.Matches(menus, "</tr>").Count);
            StringAssert.Contains("id=\"ProcessControl1_Input_hidden\" type=\"hidden\" value=\"审核\" title=\"审核文件内容\"", page);
        }
    }
}
