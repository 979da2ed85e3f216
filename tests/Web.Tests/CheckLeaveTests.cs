using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>012 CheckCard/checkleave.aspx, the leave records searched by month or day.</summary>
    [TestFixture]
    public class CheckLeaveTests
    {
        [Test]
        public void AWrongDateIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            const string path = "/CheckCard/checkleave.aspx";
            string answer = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1",
                new NameValueCollection { { "RadioGroup", "2" }, { "Text1", "abc" }, { "Select1", "1" } }));
            StringAssert.StartsWith("日期输入不正确!", answer);
        }
    }
}
