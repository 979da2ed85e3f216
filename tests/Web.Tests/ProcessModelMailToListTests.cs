using System;
using System.Data.SqlClient;
using System.Text.RegularExpressions;
using NUnit.Framework;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClTo_S;

namespace Web.Tests
{
    /// <summary>
    /// ProcessMail/ProcessModel_MailToList.aspx, the steps frame of 155's save.aspx (?cid=&amp;Bid=, a mail's) and 249's
    /// ProcessModel_Edit.aspx (?type=edit&amp;PMid=, a template's, each with 删除).
    /// </summary>
    [TestFixture]
    public class ProcessModelMailToListTests
    {
        [Test]
        public void SavingAMailOfTwoStepsFramesBoth()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = TwoSteps(out long mailId);
            string frame = Regex.Match(Site.Text(site.Get("/ProcessMail/ProcessModel/save.aspx?type=save&Mid=" + mailId)), "<iframe id=\"MailToList\"[^>]* src=\"([^\"]*)\"").Groups[1].Value;
            // The frame's address is taken against save.aspx's folder, ProcessMail/ProcessModel/: sent on to the page.
            string path = Site.Follow("/ProcessMail/ProcessModel/save.aspx", site.Get("/ProcessMail/ProcessModel/" + System.Web.HttpUtility.HtmlDecode(frame)));
            Assert.AreEqual("/ProcessMail/ProcessModel_MailToList.aspx?cid=" + mail + "&Bid=1", path);
            string page = Site.Text(site.Get(path));
            StringAssert.IsMatch("(?s)1-收件人\\(拟稿\\).*2-收件人\\(审核\\)", page);
            StringAssert.DoesNotContain("删除", page);
        }

        [Test]
        public void ATemplatesStepIsDeleted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            TwoSteps(out long mailId);
            long pmid;
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var c = cn;
                pmid = Convert.ToInt64(new Cls_SaveToProcessModel { OperationUid = Data.Admin, Password = Data.Hash("admin"), MailID = mailId, Subject = "两步" + mailId, Tag = "", Desc = "", UID = Data.Admin, PMUID = Data.Admin }.SaveToProcessModel(ref c).Rows[0]["PMID"]);
            }
            StringAssert.Contains("src=\"ProcessModel_MailToList.aspx?type=edit&amp;PMid=" + pmid + "\"", Site.Text(site.Get("/ProcessMail/ProcessModel_Edit.aspx?type=edit&PMid=" + pmid)));
            string path = "/ProcessMail/ProcessModel_MailToList.aspx?type=edit&PMid=" + pmid, page = Site.Text(site.Get(path));
            // A template's sequence is shown from 1 on, as 280 lists it.
            StringAssert.IsMatch("(?s)2-收件人\\(拟稿\\).*3-收件人\\(审核\\)", page);
            string delete = Regex.Match(page, "2-收件人\\(拟稿\\).*?__doPostBack\\(&#39;([^&]+)&#39;", RegexOptions.Singleline).Groups[1].Value;
            page = Site.Text(site.PostBack(path, page, "__EVENTTARGET", delete));
            StringAssert.DoesNotContain("(拟稿)", page);
            StringAssert.Contains("3-收件人(审核)", Site.Text(site.Get(path)));
        }

        /// <summary>A new process mail whose batch 1 has two steps, 拟稿 and 审核, sent to the administrator; gives it and its first step's MailID.</summary>
        static long TwoSteps(out long mailId)
        {
            long mail = Data.AddFile(0, "两步流程");
            mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "拟稿").Rows[0]["MailID"]);
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var c = cn;
                new Cls_AddMailTo { OperationUid = Data.Admin, Password = Data.Hash("admin"), CID = mail, Batch = 1, Sequence = 2, UID = Data.Admin, Process = "审核", Receiver = "收件人", MailToTime = DateTime.Now }.AddMailTo(ref c);
            }
            return mail;
        }
    }
}
