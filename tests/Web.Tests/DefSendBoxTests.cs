using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>351 File/defsendbox.aspx?CID=, the tree's menu item 107: the folder becomes the user's send box (gSEND&lt;uid&gt;).</summary>
    [TestFixture]
    public class DefSendBoxTests
    {
        [Test]
        public void TheChosenFolderBecomesTheUsersSendBox()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long first = Convert.ToInt64(Data.AddCategory(0, "发" + name, "").Rows[0]["ID"]), second = Convert.ToInt64(Data.AddCategory(0, "送" + name, "").Rows[0]["ID"]);
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("gSEND" + Data.Admin, ""))
            {
                StringAssert.Contains("var rpWin =  window.dialogArguments;", DefArcPreBoxTests.Confirm(site, "107", first));
                StringAssert.Contains("<td>\\发" + name + "</td>", Site.Text(site.Get("/Property/rootprops.aspx?SV=127.0.0.1%2c1433&DB=quatatix")));
                DefArcPreBoxTests.Confirm(site, "107", second);
                StringAssert.Contains("<td>\\送" + name + "</td>", Site.Text(site.Get("/Property/rootprops.aspx?SV=127.0.0.1%2c1433&DB=quatatix")));
            }
        }
    }
}
