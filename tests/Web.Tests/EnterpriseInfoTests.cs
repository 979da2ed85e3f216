using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 024 TWInfoManagement/EnterpriseInfo.aspx: a Taiwan-funded enterprise's record made under the TW root
    /// mireMexTWInfoEid (CID=0), with its other fields, shown, changed and deleted.
    /// </summary>
    [TestFixture]
    public class EnterpriseInfoTests
    {
        [Test]
        public void AddsShowsChangesAndDeletesARecord()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string root = Data.AddCategory(0, "单位库", "").Rows[0]["ID"].ToString();
            string page = "/TWInfoManagement/EnterpriseInfo.aspx";
            string added;
            using (Data.SysPara("mireMexTWInfoEid", root))
                added = Site.Text(site.PostBack(page + "?CID=0", Site.Text(site.Get(page + "?CID=0")), "Button1", "新建", new NameValueCollection
                {
                    { "txt_subject", "一厂" }, { "txt_fileDate", "2020-01-02" }, { "txt_tsName", "陈一" }, { "sel_runMode", "代理" },
                }));
            string cid = Regex.Match(added, @"addFinish\((\d+)\)").Groups[1].Value;
            Assert.IsNotEmpty(cid, added);
            Assert.AreEqual(root, Convert.ToString(Data.Entry(long.Parse(cid))["PID"]));
            string show = page + "?action=show&CID=" + cid;
            string shown = Site.Text(site.Get(show));
            StringAssert.Contains("value=\"陈一\"", shown);
            StringAssert.Contains("setValue(\"sel_runMode\", \"代理\")", shown);
            StringAssert.Contains("updFinish()", Site.Text(site.PostBack(show, shown, "Button2", "保存", new NameValueCollection
                {
                    { "txt_subject", "二厂" }, { "txt_fileDate", "2020-01-02" }, { "txt_tsName", "陈二" },
                })));
            StringAssert.Contains("value=\"陈二\"", Site.Text(site.Get(show)));
            StringAssert.Contains("delFinish()", Site.Text(site.PostBack(show, Site.Text(site.Get(show)), "Button3", "删除")));
        }
    }
}
