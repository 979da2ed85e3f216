using System.Collections.Specialized;
using System.Data.SqlClient;
using System.Text;
using NUnit.Framework;
using static ZaltaTro.ClTo_P;
using static ZaltaTro.ClTo_U;

namespace Web.Tests
{
    /// <summary>145 ProcessMail/ProcessMail_BDnew.aspx?PMID=, the dialog that uploads the form file of a process model.</summary>
    [TestFixture]
    public class ProcessMailBDnewTests
    {
        [Test]
        public void TheFileBecomesTheModelsForm()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long first = NewModel("请假"), second = NewModel("报销");
            Assert.AreEqual("<Script>window.returnValue=6;window.close();</Script>", Upload(site, first.ToString(), "请假单"));
            Upload(site, second.ToString(), "报销单");
            Upload(site, first.ToString(), "新请假单");
            Assert.AreEqual("新请假单", Form(first));
            Assert.AreEqual("报销单", Form(second));
            // A model number that is none: the error is told, nothing is stored.
            StringAssert.StartsWith("<Script>alert('", Upload(site, "请假", "请假单"));
        }

        static string Upload(Site site, string pmid, string form)
        {
            string path = "/ProcessMail/ProcessMail_BDnew.aspx?PMID=" + System.Web.HttpUtility.UrlEncode(pmid);
            string page = Site.Text(site.Get(path));
            string answer = Site.Text(site.PostFile(path, page, "FileUpload1", "表单.htm", Encoding.GetEncoding("gb2312").GetBytes(form), new NameValueCollection { { "butSumbit", "上传" } }));
            return answer.Substring(0, answer.IndexOf("</Script>") + 9);
        }

        static SqlConnection Open()
        {
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            return cn;
        }

        static long NewModel(string subject)
        {
            var add = new Cls_UpdateProcessModel { OperationUid = Data.Admin, Password = Data.Hash("admin"), Subject = subject, Tag = "", Desc = "", UID = Data.Admin, PMUID = Data.Admin };
            using (var cn = Open()) { var c = cn; return System.Convert.ToInt64(add.UpdateProcessModel(ref c).Rows[0]["PMID"]); }
        }

        static string Form(long pmid)
        {
            var get = new Cls_ProcessModelFormInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "Get", PMID = pmid };
            using (var cn = Open()) { var c = cn; return Encoding.GetEncoding("gb2312").GetString((byte[])get.ProcessModelFormInfo(ref c).Rows[0]["Content"]); }
        }
    }
}
