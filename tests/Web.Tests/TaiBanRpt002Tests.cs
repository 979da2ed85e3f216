using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>069 TWInfoManagement/Print/TaiBanRpt002.aspx?CID=: a complaint case's register and approval, to print.</summary>
    [TestFixture]
    public class TaiBanRpt002Tests
    {
        /// <summary>A case registered, approved and handled through 016's ComplainOpr.aspx; gives its CID.</summary>
        internal static string Case(Site site)
        {
            string root = Data.AddCategory(0, "投诉库", "").Rows[0]["ID"].ToString();
            string page = "/TWInfoManagement/ComplainOpr.aspx?type=Register&action=RegisterS&CID=" + root;
            string cid = Regex.Match(Site.Text(site.PostBack(page, Site.Text(site.Get(page)), "Button1", "登记", new NameValueCollection
            {
                { "txt_subject", "欠薪" }, { "txt_fileDate", "2020-01-02" }, { "radio_TSorTB", "台商" }, { "sel_caseKind", "非涉诉案件" },
                { "sel_caseProperty", "民事案件" }, { "ta_caseCause", "工资未付" },
            })), @"registerFinish\((\d+)\)").Groups[1].Value;
            page = "/TWInfoManagement/ComplainOpr.aspx?type=ExaApp&action=ExaAppS&CID=" + cid;
            site.PostBack(page, Site.Text(site.Get(page)), "Button5", "审批", new NameValueCollection { { "ta_leaderBPS", "尽快办理" } });
            page = "/TWInfoManagement/ComplainOpr.aspx?type=Transact&action=TransactS&CID=" + cid;
            site.PostBack(page, Site.Text(site.Get(page)), "Button7", "办理", new NameValueCollection
            {
                { "ta_transactProcess", "约谈" }, { "ta_transactResult", "已付" }, { "ta_leaderJPS", "同意" }, { "radio_caseClose", "已结案" }, { "txt_caseCloseDate", "2020-02-03" },
            });
            return cid;
        }

        [Test]
        public void PrintsTheCaseAndItsApproval()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string text = Site.Text(site.Get("/TWInfoManagement/Print/TaiBanRpt002.aspx?CID=" + Case(site)));
            StringAssert.Contains(">台商</td>", text);
            StringAssert.Contains("□涉诉案件   √非涉诉案件", text);
            StringAssert.Contains("√民事案件", text);
            StringAssert.Contains(">工资未付&nbsp;</td>", text);
            StringAssert.Contains(">尽快办理&nbsp;</td>", text);
        }
    }
}
