using System.Collections.Specialized;
using System.Net;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>033 ProcessMail/leadermailbox.aspx: its dates go to the search (AllFind's varchar @T1, @T2) as typed, and SQL Server converts them.</summary>
    [TestFixture]
    public class LeaderMailboxDateTests
    {
        const string Page = "/ProcessMail/leadermailbox.aspx?sv=127.0.0.1%2c1433&db=quatatix&leader=all";

        [Test]
        public void AnUnreadableDateIsRefusedNotListed()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get(Page));
            using (var r = site.PostBack(Page, page, "__EVENTTARGET", "LinkButton1", new NameValueCollection { { "startDate", "2000-01-01" }, { "endDate", "notadate" } }))
            {
                // The conversion error (Msg 241) reaches ZaltaTro, which gives the page no table to list.
                Assert.AreEqual(HttpStatusCode.InternalServerError, r.StatusCode);
                StringAssert.DoesNotContain("封", Site.Text(r));
            }
        }
    }
}
