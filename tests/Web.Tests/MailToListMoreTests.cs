using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 321's 更多, ProcessMail/MailToList_more.aspx?CID=&amp;BatChID=&amp;Sequence=&amp;MailId=: every receiver of the batch (321
    /// shows ten a step), MailId's row marked; and 088's mail links, MisFrame/MailProcessingView.aspx?CID=&amp;BatChID=&amp;Sequence=,
    /// the same list with the step's rows marked.
    /// </summary>
    [TestFixture]
    public class MailToListMoreTests
    {
        [Test]
        public void ListsEveryReceiverOfTheBatch()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "十一人");
            long mailId = 0;
            for (int i = 0; i < 11; i++) mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "阅读").Rows[0]["MailID"]);
            string page = Site.Text(site.Get("/ProcessMail/MailToList.aspx?CID=" + mail + "&BatChID=1&Sequence=1&MailId=" + mailId));
            string more = Regex.Match(page, "href=\"(MailToList_more.aspx[^\"]*)\"").Groups[1].Value.Replace("&amp;", "&");
            string list = Site.Text(site.Get("/ProcessMail/" + more));
            Assert.AreEqual(11, Regex.Matches(list, "【流程:1】").Count);
            Assert.AreEqual(1, Regex.Matches(list, "<tr style='color:#FF6600;'>").Count);
        }

        [Test]
        public void TheOrganisationsMailLinkShowsTheMailInProcess()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "处理中" + Guid.NewGuid().ToString("N").Substring(0, 6));
            long[] step = MailViewRptTests.Started(site, mail, "会签", "请会签");
            string org = Site.Text(site.Get("/MisFrame/organization.aspx?CID=" + Data.AddCategory(0, "组织", "mireMexOrg").Rows[0]["ID"]));
            string link = "MailProcessingView.aspx?CID=" + mail + "&BatChID=" + step[0] + "&Sequence=2";
            StringAssert.Contains("<a href='" + link + "'", org);
            string view = Site.Text(site.Get("/MisFrame/" + link));
            StringAssert.Contains("<tr style='color:#FF6600;'><td>【流程:2】</td><td>系统管理员</td><td>会签</td>", view);
            StringAssert.Contains("<p>请会签</p>", view);
        }
    }
}
