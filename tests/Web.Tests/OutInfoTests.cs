using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>316 QKSystem/OutInfo.aspx?Uid=, the dialog of DateInfo_Edit's 外出登记: a user's going out, noted on his day.</summary>
    [TestFixture]
    public class OutInfoTests
    {
        [Test]
        public void TheGoingOutIsNotedOnTheDay()
        {
            int uid = Data.Register("pw", out string name);
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/QKSystem/OutInfo.aspx?Uid=" + uid;
            site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1", new NameValueCollection { { "TextArea1", "去银行" } }).Close();
            StringAssert.Contains("，外出，去银行<br />", Site.Text(site.Get("/QKSystem/DateInfo_Edit.aspx?XUID=" + uid + "&DateTime=" + Attendance.Today)));
        }
    }
}
