using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 255 TWInfoManagement/SMSSend.aspx?Cids=: an SMS to the numbers given (those of the TW entries Cids names, and
    /// typed ones), each waiting in the SMS table for the site's scheduler and modem; 279's SMSSendList (GetPageHTML)
    /// lists them with their state.
    /// </summary>
    [TestFixture]
    public class SMSSendTests
    {
        const string Type = "TWInfoManagement_SMSSend,Web";

        [Test]
        public void SendsToEachNumberAndListsIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string units = Data.AddCategory(0, "单位库", "", kind: 2).Rows[0]["ID"].ToString();
            using (Data.SysPara("mireMexTWInfoEid", units))
            using (Data.SysPara("mireMexTWInfoCid", units))
            {
                // An enterprise recorded (024) with its mobile number: the page opened on it has the number to send to.
                const string Record = "/TWInfoManagement/EnterpriseInfo.aspx?CID=0";
                string added = Site.Text(site.PostBack(Record, Site.Text(site.Get(Record)), "Button1", "新建", new NameValueCollection
                    { { "txt_subject", "一厂" }, { "txt_fileDate", "2020-01-02" }, { "txt_MPNum", "13912345678" } }));
                string cid = Regex.Match(added, @"addFinish\((\d+)\)").Groups[1].Value;
                StringAssert.Contains(">13912345678;  </textarea>", Site.Text(site.Get("/TWInfoManagement/SMSSend.aspx?Cids=" + cid)));
            }
            string text = "短信" + Guid.NewGuid().ToString("N").Substring(0, 6);
            StringAssert.Contains("True", site.Ajax(Type, "SendSMS", "[\"13912345678;  13812345678;  \",\"" + text + "\"]"));
            // No number given: nothing is sent.
            StringAssert.Contains("True", site.Ajax(Type, "SendSMS", "[\" ; \",\"" + text + "空\"]"));
            string list = Regex.Unescape(site.Ajax(Type, "GetPageHTML", "[0,100,0]") + site.Ajax(Type, "GetPageHTML", "[9,100,0]") + site.Ajax(Type, "GetPageHTML", "[7,100,0]"));
            Assert.AreEqual(2, Regex.Matches(list, text + @"</td>\s*<td>[^<]*</td>\s*<td>(等待发送|发送成功|发送失败)</td>").Count, list);
            StringAssert.DoesNotContain(text + "空", list);
        }
    }
}
