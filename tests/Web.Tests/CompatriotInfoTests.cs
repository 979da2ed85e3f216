using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 015 TWInfoManagement/CompatriotInfo.aspx: a compatriot's record made under the TW root mireMexTWInfoCid
    /// (CID=0), with its other fields, shown, changed and deleted.
    /// </summary>
    [TestFixture]
    public class CompatriotInfoTests
    {
        [Test]
        public void AddsShowsChangesAndDeletesARecord()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string root = Data.AddCategory(0, "人员库", "").Rows[0]["ID"].ToString();
            string page = "/TWInfoManagement/CompatriotInfo.aspx";
            string added;
            using (Data.SysPara("mireMexTWInfoCid", root))
                added = Site.Text(site.PostBack(page + "?CID=0", Site.Text(site.Get(page + "?CID=0")), "Button1", "新建", new NameValueCollection
                {
                    { "txt_subject", "林一" }, { "radio_emergency", "普通" }, { "txt_fileDate", "2020-01-02" },
                    { "sel_area", "台中" }, { "txt_nowAddress", "佛山" },
                }));
            string cid = Regex.Match(added, @"addFinish\((\d+)\)").Groups[1].Value;
            Assert.IsNotEmpty(cid, added);
            Assert.AreEqual(root, Convert.ToString(Data.Entry(long.Parse(cid))["PID"]));
            string show = page + "?action=show&CID=" + cid;
            string shown = Site.Text(site.Get(show));
            StringAssert.Contains("value=\"林一\"", shown);
            StringAssert.Contains("setValue(\"sel_area\", \"台中\")", shown);
            StringAssert.Contains("updFinish()", Site.Text(site.PostBack(show, shown, "Button2", "保存", new NameValueCollection
                {
                    { "txt_subject", "林二" }, { "radio_emergency", "普通" }, { "txt_fileDate", "2020-01-02" }, { "sel_area", "高雄" },
                })));
            shown = Site.Text(site.Get(show));
            StringAssert.Contains("value=\"林二\"", shown);
            StringAssert.Contains("setValue(\"sel_area\", \"高雄\")", shown);
            StringAssert.Contains("delFinish()", Site.Text(site.PostBack(show, shown, "Button3", "删除")));
        }
    }
}
