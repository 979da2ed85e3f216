using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 273 TWInfoManagement/Recount/recount.aspx: the chosen statistics control rendered by Ajax GetTableHTML,
    /// and sent as Excel (导出Excel).
    /// </summary>
    [TestFixture]
    public class RecountTests
    {
        const string Page = "/TWInfoManagement/Recount/recount.aspx", Type = "TWInfoManagement_Recount_recount,Web";

        [Test]
        public void LoadsWithTheYearsAndDates()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string text = Site.Text(site.Get(Page));
            StringAssert.Contains("<option selected=\"selected\" value=\"" + System.DateTime.Now.Year + "\">", text);
            StringAssert.Contains("TWInfoManagement_Recount_recount", text);
        }

        [Test]
        public void AnUnknownTableGivesNothing()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("\"value\":\"\"", site.Ajax(Type, "GetTableHTML", "[\"XXXX\",\"2020-1-1\",\"2020-12-31\",\"2020\",\"\"]").Replace(" ", ""));
        }
    }
}
