using System;
using System.Collections.Specialized;
using System.Net;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>305 QKSystem/EditTime.aspx, the dialog of DateInfo_Edit's 修改: an administrator sets a period's check-in or -out time.</summary>
    [TestFixture]
    public class EditTimeTests
    {
        [Test]
        public void ThePeriodsTimeIsSetWithANote()
        {
            int uid = Data.Register("pw", out string name);
            long day = Attendance.Plan(uid, DateTime.Today.AddHours(9), DateTime.Today.AddHours(18));
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/QKSystem/EditTime.aspx?Id=" + day + "&XUID=" + uid + "&Date=" + Attendance.Today + "&Time=11";
            var refused = site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1",
                new NameValueCollection { { "Text1", "8点55" }, { "TextArea1", "忘带卡" } }); // a time that is no time changes nothing
            Assert.AreEqual(HttpStatusCode.OK, refused.StatusCode);
            StringAssert.DoesNotContain("window.close()", Site.Text(refused));
            StringAssert.DoesNotContain("忘带卡<br />", Site.Text(site.Get("/QKSystem/DateInfo_Edit.aspx?XUID=" + uid + "&DateTime=" + Attendance.Today)));
            string answer = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1",
                new NameValueCollection { { "Text1", "08:55" }, { "TextArea1", "忘带卡" } }));
            Assert.AreEqual("<script>dialogArguments.document.forms[0].submit();window.close();</script>", answer);
            string page = Site.Text(site.Get("/QKSystem/DateInfo_Edit.aspx?XUID=" + uid + "&DateTime=" + Attendance.Today));
            StringAssert.Contains("准点,未打卡", page);
            StringAssert.Contains("08:55，第一时段上班，忘带卡<br />", page);
        }
    }
}
