using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>173 Client_Management/CMTelLog.aspx?CID=, a client's record read-only (name, contact).</summary>
    [TestFixture]
    public class CMTelLogTests
    {
        [Test]
        public void ShowsTheClientsRecord()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long client = Convert.ToInt64(Data.AddCategory(0, "辛公司", "mireMexCM").Rows[0]["ID"]);
            string page = Site.Text(site.Get("/Client_Management/CMTelLog.aspx?CID=" + client));
            StringAssert.Contains("value=\"辛公司\"", page);
            StringAssert.Contains("value=\"test\"", page);
        }
    }
}
