using System;
using System.Data.SqlClient;
using System.Text;
using NUnit.Framework;
using static ZaltaTro.ClTo_P;

namespace Web.Tests
{
    /// <summary>050 ProcessMail/ProcessFileShow.aspx?PMID=[&amp;tType=SH], the stored HTML form (GB2312) of a process-mail template.</summary>
    [TestFixture]
    public class ProcessFileShowTests
    {
        [Test]
        public void ShowsTheFormOfTheTemplateAsked()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long one = Form("<b>请假单</b>"), two = Form("<b>报销单</b>");
            string page = Site.Text(site.Get("/ProcessMail/ProcessFileShow.aspx?tType=SH&PMID=" + two));
            StringAssert.StartsWith("<script>window.parent.MailBiaoDan.frameElement.style.display=''</script><b>报销单</b>", page);
            StringAssert.StartsWith("<b>请假单</b>", Site.Text(site.Get("/ProcessMail/ProcessFileShow.aspx?PMID=" + one)));
        }

        [Test]
        public void ATemplateWithoutAFormHidesTheFrame()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.StartsWith("<script>window.parent.MailBiaoDan.frameElement.style.display='none'</script>", Site.Text(site.Get("/ProcessMail/ProcessFileShow.aspx?tType=SH&PMID=987654321")));
        }

        /// <summary>Stores a form for a new template number, as the form upload (145 Processmail_BDnew) does; gives that number.</summary>
        static long Form(string html)
        {
            long pmid = DateTime.Now.Ticks % 1000000000;
            byte[] content = Encoding.GetEncoding("gb2312").GetBytes(html);
            var info = new Cls_ProcessModelFormInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Update", PMID = pmid, Description = "", Size = content.Length, Content = content };
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            using (cn)
            {
                cn.Open();
                info.ProcessModelFormInfo(ref cn);
            }
            return pmid;
        }
    }
}
