using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 016 TWInfoManagement/ComplainOpr.aspx: a complaint registered under the TW root mireMexTWInfoTid (CID=0), approved
    /// and handled, each step's text a daybook entry read back; the register step changed.
    /// </summary>
    [TestFixture]
    public class ComplainOprTests
    {
        [Test]
        public void RegistersApprovesAndHandlesACase()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string root = Data.AddCategory(0, "投诉库", "").Rows[0]["ID"].ToString();
            string page = "/TWInfoManagement/ComplainOpr.aspx?type=Register&action=RegisterS&CID=0";
            string done;
            using (Data.SysPara("mireMexTWInfoTid", root))
                done = Site.Text(site.PostBack(page, Site.Text(site.Get(page)), "Button1", "登记", new NameValueCollection
                {
                    { "txt_subject", "欠薪" }, { "txt_fileDate", "2020-01-02" }, { "sel_area", "台中" }, { "radio_TSorTB", "台商" },
                    { "sel_caseSource", "来信" }, { "sel_caseKind", "涉诉案件" }, { "sel_caseProperty", "民事案件" }, { "ta_caseCause", "工资未付" },
                }));
            string cid = Regex.Match(done, @"registerFinish\((\d+)\)").Groups[1].Value;
            Assert.IsNotEmpty(cid, done);
            string exa = "/TWInfoManagement/ComplainOpr.aspx?type=ExaApp&action=ExaAppS&CID=" + cid;
            StringAssert.Contains("ExaAppFinish(" + cid + ")", Site.Text(site.PostBack(exa, Site.Text(site.Get(exa)), "Button5", "审批",
                new NameValueCollection { { "ta_leaderBPS", "尽快办理" } })));
            string act = "/TWInfoManagement/ComplainOpr.aspx?type=Transact&action=TransactS&CID=" + cid;
            StringAssert.Contains("TransactFinish(" + cid + ")", Site.Text(site.PostBack(act, Site.Text(site.Get(act)), "Button7", "办理", new NameValueCollection
            {
                { "ta_transactProcess", "约谈" }, { "ta_transactResult", "已付" }, { "ta_leaderJPS", "同意" }, { "radio_caseClose", "已结案" }, { "txt_caseCloseDate", "2020-02-03" },
            })));
            string shown = Site.Text(site.Get("/TWInfoManagement/ComplainOpr.aspx?type=Transact&action=TransactE&CID=" + cid));
            StringAssert.Contains(">已付</textarea>", shown);
            StringAssert.Contains("setValue(\"radio_caseClose\", \"已结案\")", shown);
            StringAssert.Contains(">尽快办理</textarea>", Site.Text(site.Get("/TWInfoManagement/ComplainOpr.aspx?type=ExaApp&action=ExaAppE&CID=" + cid)));
            string reg = "/TWInfoManagement/ComplainOpr.aspx?type=Register&action=RegisterE&CID=" + cid;
            shown = Site.Text(site.Get(reg));
            StringAssert.Contains(">工资未付</textarea>", shown);
            StringAssert.Contains("setValue(\"sel_area\", \"台中\")", shown);
            StringAssert.Contains("RupdFinish()", Site.Text(site.PostBack(reg, shown, "Button2", "保存", new NameValueCollection
            {
                { "txt_subject", "欠薪" }, { "txt_fileDate", "2020-01-02" }, { "sel_area", "高雄" }, { "ta_caseCause", "工资未付两月" },
            })));
            shown = Site.Text(site.Get(reg));
            StringAssert.Contains(">工资未付两月</textarea>", shown);
            StringAssert.Contains("setValue(\"sel_area\", \"高雄\")", shown);
        }
    }
}
