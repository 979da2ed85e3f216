using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 131's details (FileList/FileList.aspx, meg) open an entry's 属性 in 086's cards window, as 120's list does; its tab
    /// card, read again after a save (217's isClose), saves a second time.
    /// </summary>
    [TestFixture]
    public class FileListPropertiesTests
    {
        [Test]
        public void PropertiesOpenTheCardsWindowWhoseCardSavesTwice()
        {
            long folder = CardTjbTests.Category();
            long entry = Data.AddFile(folder, "报告");
            var site = new Site();
            site.LoginAsAdmin();
            string list = Site.Text(site.Get("/FileList/FileList.aspx?SV=127.0.0.1%2c1433&DB=quatatix&CID=" + folder));
            string link = Regex.Match(list, @"callDialog1\(\\""([^""\\]+)"" \+ id [^>]*>属性<").Groups[1].Value;
            string path = new Uri(new Uri(Site.Root + "/FileList/FileList.aspx"), link + entry).PathAndQuery.Substring(Site.Dir.Length);
            Assert.AreEqual("/Property/mireMexCards.aspx?ItemID=" + entry, path);
            string cards = Site.Text(site.Get(path));
            StringAssert.Contains("src=\"Card_TJB.aspx?ItemID=" + entry + "\"", cards);
            StringAssert.Contains("var isClose = 0", cards);
            StringAssert.Contains("<Script>window.parent.isClose++</Script>", CardTjbTests.Save(site, entry, "请示", 0));
            StringAssert.Contains("<Script>window.parent.isClose++</Script>", CardTjbTests.Save(site, entry, "批复", 0));
            StringAssert.Contains("value=\"批复\" name=\"txtSubject\"", Site.Text(site.Get("/Property/Card_TJB.aspx?ItemID=" + entry)));
        }

        [Test]
        public void TheDetailsOpenNoCardOutsideTheCardsWindow()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string list = Site.Text(site.Get("/FileList/FileList.aspx?SV=127.0.0.1%2c1433&DB=quatatix&CID=" + CardTjbTests.Category()));
            // 118's card saves a second time only inside the cards window (window.parent.isClose), where 属性 opens it.
            StringAssert.Contains("callDialog1(\\\"../Property/mireMexCards.aspx?ItemID=\" + id", list);
            StringAssert.DoesNotContain("../Property/Card_T", list);
        }
    }
}
