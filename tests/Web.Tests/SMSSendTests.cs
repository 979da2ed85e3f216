using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 255 TWInfoManagement/SMSSend.aspx?Cids=: an SMS to the numbers given, each waiting in the SMS table for the
    /// site's scheduler and modem; 279's SMSSendList (GetPageHTML) lists them with their state.
    /// </summary>
    [TestFixture]
    public class SMSSendTests
    {
        [Test]
        public void SendsToEachNumberAndListsIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string units = Data.AddCategory(0, "单位库", "").Rows[0]["ID"].ToString();
            using (Data.SysPara("mireMexTWInfoEid", units))
            using (Data.SysPara("mireMexTWInfoCid", units))
                StringAssert.Contains("id=\"MailTo\"", Site.Text(site.Get("/TWInfoManagement/SMSSend.aspx?Cids=0")));
            string text = "短信" + Guid.NewGuid().ToString("N").Substring(0, 6);
            StringAssert.Contains("True", site.Ajax("TWInfoManagement_SMSSend,Web", "SendSMS", "[\"13912345678;  13812345678;  \",\"" + text + "\"]"));
            string list = Regex.Unescape(site.Ajax("TWInfoManagement_SMSSend,Web", "GetPageHTML", "[0,100,0]")
                        + site.Ajax("TWInfoManagement_SMSSend,Web", "GetPageHTML", "[9,100,0]")
                        + site.Ajax("TWInfoManagement_SMSSend,Web", "GetPageHTML", "[7,100,0]"));
            Assert.AreEqual(2, list.Split(new[] { text }, StringSplitOptions.None).Length - 1, list);
        }
    }
}
