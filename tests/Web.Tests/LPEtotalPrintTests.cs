using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// The purposes and effects of use counted: 299's MisFrame/LPEtotal_All.ascx, in 349's print page
    /// MisFrame/LPEtotalPrint.aspx?St=&amp;Et= and in 092's Ajax GetLPEData.
    /// </summary>
    [TestFixture]
    public class LPEtotalPrintTests
    {
        static int Count(string page, string name) => int.Parse(Regex.Match(Regex.Unescape(page), name + @"\s*</td>(?:(?!</tr>)[\s\S])*?(\d+)\(\d+%\)").Groups[1].Value);

        [Test]
        public void ALoginsPurposeIsCounted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            const string path = "/MisFrame/LPEtotalPrint.aspx?St=2000-1-1&Et=2099-1-1";
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("利用目的与效果统计(2000-1-1到2099-1-1)", page);
            int before = Count(page, "编史修志");
            site.Ajax("MisFrame_Manage,WebCs", "Login_In", "[3]");
            Assert.AreEqual(before + 1, Count(Site.Text(site.Get(path)), "编史修志"));
            Assert.AreEqual(before + 1, Count(site.Ajax("MisFrame_LPEtotalControl,Web", "GetLPEData", "[\"2000-1-1\",\"2099-1-1\"]"), "编史修志"));
        }
    }
}
