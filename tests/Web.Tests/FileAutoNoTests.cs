using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>168 Property/fileautono.aspx?YearX=, the numbering dialog of 211's card (a double click on its number box): document numbers of a year.</summary>
    [TestFixture]
    public class FileAutoNoTests
    {
        [Test]
        public void GivesTheNumbersOfEachPrefixInTurn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/Property/fileautono.aspx?YearX=" + new Random().Next(3000, 9000), year = path.Substring(path.Length - 4);
            StringAssert.Contains("value=\"1\"", Site.Text(site.Get(path)));
            StringAssert.Contains("window.returnValue='办[" + year + "]0007号'", Take(site, path, "办", "7"));
            StringAssert.Contains("window.returnValue='人[" + year + "]0001号'", Take(site, path, "人", "1"));
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("<option selected=\"selected\" value=\"2\">人</option>", page);
            StringAssert.Contains("<option value=\"8\">办</option>", page);
            page = Site.Text(site.PostBack(path, page, "TypeX", "删除", new NameValueCollection { { "cmdTag", "2" } }));
            StringAssert.DoesNotContain(">人</option>", page);
            StringAssert.Contains("<option selected=\"selected\" value=\"8\">办</option>", page);
        }

        [Test]
        public void ANumberOfFiveDigitsIsTakenAsItIs()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string path = "/Property/fileautono.aspx?YearX=" + new Random().Next(3000, 9000), year = path.Substring(path.Length - 4);
            StringAssert.Contains("window.returnValue='办[" + year + "]12345号'", Take(site, path, "办", "12345"));
        }

        [Test]
        public void TheCardsNumberBoxOpensIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string card = Site.Text(site.Get("/Property/Card_TZH.aspx?ItemID=" + Data.AddFile(0, "报告")));
            StringAssert.Contains("onDblClick=\"JavaScript:onFileAutoNo()\"", card);
            StringAssert.Contains("\"fileautono.aspx?YearX=\"", card);
        }

        static string Take(Site site, string path, string prefix, string number)
        {
            var fields = new NameValueCollection { { "txtTag", prefix }, { "txtNum", number } };
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "TypeX", "采用", fields));
        }
    }
}
