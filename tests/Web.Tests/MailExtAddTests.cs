using System.Collections.Specialized;
using System.Data.SqlClient;
using System.Text;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>136 ProcessMail/MailExt_Add.aspx?ItemID=&amp;BatchX=, an attachment uploaded to a process mail's batch (171's 添加附件).</summary>
    [TestFixture]
    public class MailExtAddTests
    {
        [Test]
        public void UploadsEachFileAsTheBatchsNextAttachment()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "请审批");
            Data.AddMailTo(mail, Data.Admin, "审批");
            string path = Site.Follow("/ProcessMail/MailExt_Add.aspx", site.Get("/ProcessMail/MailExt_Add.aspx?ItemID=" + mail + "&BatchX=1"));
            StringAssert.Contains("&UploadID=", path);
            string page = Site.Text(site.Get(path));
            // No file chosen: the form comes back and nothing is added.
            StringAssert.Contains("id=\"file\"", Site.Text(site.PostFile(path, page, "file", "", new byte[0], new NameValueCollection { { "Submit", "上传" } })));
            string answer = Site.Text(site.PostFile(path, page, "file", @"C:\docs\合同.txt", Encoding.UTF8.GetBytes("一"), new NameValueCollection { { "Submit", "上传" } }));
            StringAssert.StartsWith("<script>parent.GetdialogArguments().document.getElementById('Submit').click();", answer);
            site.PostFile(path, page, "file", "批注.doc", Encoding.UTF8.GetBytes("二"), new NameValueCollection { { "subject", "意见" }, { "Submit", "上传" } }).Close();
            Assert.AreEqual("合同 .txt 一|意见 .doc 二", Attachments(mail));
        }

        /// <summary>Batch 1's attachments of the mail: subject, suffix and content, in order.</summary>
        static string Attachments(long mail)
        {
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var rows = new System.Collections.Generic.List<string>();
                using (var r = new SqlCommand("select Subject, Suffix, ConTent from Mail_Attach where CID = @CID and Batch = 1 order by Sequence", cn) { Parameters = { new SqlParameter("@CID", mail) } }.ExecuteReader())
                    while (r.Read()) rows.Add(r[0] + " " + r[1] + " " + Encoding.UTF8.GetString((byte[])r[2]));
                return string.Join("|", rows);
            }
        }
    }
}
