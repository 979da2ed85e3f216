using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>161 ProcessMail/default_test.aspx (reached by its address), the test of 124.6 hours in 7.5-hour days.</summary>
    [TestFixture]
    public class DefaultTestTests
    {
        [Test]
        public void WritesTheHoursAsDaysHoursAndMinutes()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.StartsWith("16日4小时36分钟", Site.Text(site.Get("/ProcessMail/default_test.aspx")));
        }
    }
}
