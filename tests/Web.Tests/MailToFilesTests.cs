using System.Collections.Specialized;
using System.Data.SqlClient;
using System.Text;
using NUnit.Framework;
using static ZaltaTro.ClTo_G;

namespace Web.Tests
{
    /// <summary>091 ProcessMail/MailToFiles.aspx?CID=&amp;BID=&amp;Sequence=, a process mail's batch of attachments made the mail entry's files.</summary>
    [TestFixture]
    public class MailToFilesTests
    {
        [Test]
        public void TheBatchsAttachmentsBecomeTheEntrysFiles()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "公文");
            short one = Data.AddMailAttach(mail, "附件一", Encoding.UTF8.GetBytes("一")), two = Data.AddMailAttach(mail, "附件二", Encoding.UTF8.GetBytes("二"));
            string path = "/ProcessMail/MailToFiles.aspx?CID=" + mail + "&BID=1&Sequence=1";
            string answer = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button1", "确定"));
            Assert.AreEqual("<script>alert('操作成功');</script><script>parent.closeWin();</script>", answer);
            Assert.AreEqual("一", Encoding.UTF8.GetString(Extra(mail, one)));
            Assert.AreEqual("二", Encoding.UTF8.GetString(Extra(mail, two)));
        }

        [Test]
        public void ABatchThatIsNoNumberCopiesNothing()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "公文");
            short one = Data.AddMailAttach(mail, "附件一", Encoding.UTF8.GetBytes("一"));
            string path = "/ProcessMail/MailToFiles.aspx?CID=" + mail + "&BID=一";
            StringAssert.DoesNotContain("操作成功", Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "Button1", "确定")));
            Assert.IsNull(Extra(mail, one));
        }

        /// <summary>Extra <paramref name="sequence"/> of entry <paramref name="id"/> (Files_Ext), as the file pages read it; null when there is none.</summary>
        static byte[] Extra(long id, short sequence)
        {
            var get = new Cls_GetFileContent { OperationUid = Data.Admin, Password = Data.Hash("admin"), CID = id, ID = sequence, TableName = "Files_Ext" };
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var rows = get.GetFileContent(cn).Rows;
                return rows.Count == 0 ? null : (byte[])rows[0]["ConTent"];
            }
        }
    }
}
