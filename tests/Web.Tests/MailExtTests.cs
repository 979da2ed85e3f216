using System;
using System.Text;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 171 ProcessMail/MailExt.aspx?Cid=&amp;BatChID=&amp;Sequence=&amp;MailId=, the attachments of a process mail's batch in
    /// 193's mail view, with what the step's process and state allow (the seeded 提交 may add, change, delete).
    /// </summary>
    [TestFixture]
    public class MailExtTests
    {
        [Test]
        public void TheWriterDeletesAnAttachmentButNotTheBody()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "公文");
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "提交").Rows[0]["MailID"]);
            Data.SetProcessState(mail, mailId, 1);
            Data.AddMailAttach(mail, "正文", Encoding.UTF8.GetBytes("正文"));
            short two = Data.AddMailAttach(mail, "附件二", Encoding.UTF8.GetBytes("二"));
            string path = "/ProcessMail/MailExt.aspx?Cid=" + mail + "&BatChID=1&Sequence=1&MailId=" + mailId;
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("MailExt_change.aspx?ItemID=" + mail + "&amp;BatchX=1&amp;SequenceX=" + two, page);
            MatchCollection deletes = Regex.Matches(page, "__doPostBack\\(&#39;(File_Edit[^&]*)&#39;");
            Assert.AreEqual(1, deletes.Count, "the body (attachment 1) has no delete");
            site.PostBack(path, page, "__EVENTTARGET", deletes[0].Groups[1].Value).Close();
            Assert.IsNull(Data.MailAttachContent(mail, two));
            Assert.IsNotNull(Data.MailAttachContent(mail, 1));
        }

        [Test]
        public void The存入邮箱OfAReceiverKeepsTheMailInHisBox()
        {
            int uid = Data.Register("pw", out string name);
            var site = new Site();
            StringAssert.Contains("parent.closeWin();", site.Login(name, "pw"));
            long mail = Data.AddFile(0, "公文" + name);
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, uid, "审核").Rows[0]["MailID"]);
            Data.SetProcessState(mail, mailId, 1);
            Data.AddMailAttach(mail, "正文", Encoding.UTF8.GetBytes("正文"));
            string page = Site.Text(site.Get("/ProcessMail/MailExt.aspx?Cid=" + mail + "&BatChID=1&Sequence=1&MailId=" + mailId));
            StringAssert.Contains("onclick=\"SaveToMailBox();\"", page);
            // The link's dialog: 309's page with the mail and its batch, as it reads them.
            StringAssert.Contains("OpenDialog(\"SaveToMyInbox.aspx?CID=\" + encodeURIComponent(q.get(\"Cid\")) + \"&BID=\" + encodeURIComponent(q.get(\"BatChID\"))", page);
            string dialog = "/ProcessMail/SaveToMyInbox.aspx?CID=" + mail + "&BID=1";
            StringAssert.Contains("保存成功", Site.Text(site.PostBack(dialog, Site.Text(site.Get(dialog)), "button", "保存到我的文件")));
            var box = new ZaltaTro.ClTo_O.Cls_OpenCategory { OperationUid = uid, Password = Data.Hash("pw"), CID = Data.BoxOf(uid, "pw"), FromSeq = 0, ToSeq = 0 };
            using (var cn = new System.Data.SqlClient.SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var c = cn;
                Assert.AreEqual("公文" + name, box.OpenCategory(ref c).Rows[0]["Subject"]);
            }
        }

        [Test]
        public void AStepWithoutAttachmentRightsOnlyLists()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "公文");
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "审批").Rows[0]["MailID"]);
            Data.AddMailAttach(mail, "正文", Encoding.UTF8.GetBytes("正文"));
            string page = Site.Text(site.Get("/ProcessMail/MailExt.aspx?Cid=" + mail + "&BatChID=1&Sequence=1&MailId=" + mailId));
            StringAssert.Contains(">正文</a>", page);
            StringAssert.DoesNotContain("id=\"AddAtt\"", page);
            StringAssert.DoesNotContain("MailExt_change.aspx", page);
        }
    }
}
