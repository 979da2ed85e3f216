using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>112 File/DateBook.aspx, the header with today's date and the user's name.</summary>
    [TestFixture]
    public class DateBookTests
    {
        [Test]
        public void ShowsTodayAndTheUser()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/File/DateBook.aspx"));
            StringAssert.Contains("<span id=\"Name\">系统管理员</span>", page);
            StringAssert.Contains("<span id=\"Time\">" + System.DateTime.Now.ToString("M/d/yyyy"), page);
        }
    }
}
