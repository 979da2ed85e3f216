using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>256 Property/ProName.aspx?CID=&amp;Kind=, the field names of a level, opened by the unit card's subject label (197 fProName).</summary>
    [TestFixture]
    public class ProNameTests
    {
        [Test]
        public void NamesGivenToAFolderAndBelowShowOnTheUnitCard()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "单位", null).Rows[0]["ID"]);
            long unit = Data.AddFile(folder, "单位一");
            StringAssert.Contains("fProName(" + unit + ",2)", Site.Text(site.Get("/Property/Card_TDW.aspx?ItemID=" + unit)));
            string answer = Save(site, folder, "Rb2", "公司名称");
            StringAssert.Contains("window.returnValue='Subject$|公司名称|$", answer);
            StringAssert.Contains(">公司名称</span>", Site.Text(site.Get("/Property/Card_TDW.aspx?ItemID=" + unit)));
            Save(site, folder, "Rb4", "公司名称");
            StringAssert.Contains(">单位名称</span>", Site.Text(site.Get("/Property/Card_TDW.aspx?ItemID=" + unit)));
        }

        [Test]
        public void ANameWithACommaIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "单位", null).Rows[0]["ID"]);
            StringAssert.StartsWith("<Script>alert('更改的名称中不能含有逗号！')</Script>", Save(site, folder, "Rb1", "公司,名称"));
            Assert.AreEqual("单位名称", Value(Site.Text(site.Get(Path(folder))), "Subject"));
        }

        static string Value(string page, string field)
        {
            string box = Regex.Match(page, "<input[^>]*name=\"txt" + field + "\"[^>]*>").Value;
            return Regex.Match(box, "value=\"([^\"]*)\"").Groups[1].Value;
        }

        static string Path(long cid) { return "/Property/ProName.aspx?CID=" + cid + "&Kind=2"; }

        /// <summary>The dialog posted with its choice Rb and the subject's name; the other fields as they stand.</summary>
        static string Save(Site site, long cid, string rb, string subject)
        {
            string page = Site.Text(site.Get(Path(cid)));
            var fields = new NameValueCollection { { "Rb", rb } };
            foreach (string f in "Subject,ZTC,FLH,Author,FileDate,GeogID,Mj,Description,Tag".Split(','))
                fields.Add("txt" + f, f == "Subject" ? subject : Value(page, f));
            return Site.Text(site.PostBack(Path(cid), page, "butSubmit", "确定", fields));
        }
    }
}
