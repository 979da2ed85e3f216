using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>335 File/autotier_sequence.aspx?CID=, the tree's menu item 40: a category's entries numbered anew (Tier_Sequence) in the order chosen.</summary>
    [TestFixture]
    public class AutoTierSequenceTests
    {
        static string Sort(Site site, long category, NameValueCollection fields)
        {
            string path = "/File/autotier_sequence.aspx?CID=" + category;
            fields.Add("__EVENTARGUMENT", "Click");
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "Button1", fields));
        }

        static string List(Site site, long category) { return Site.Text(site.Get("/File/Filelist.aspx?CID=" + category)); }

        [Test]
        public void TheEntriesTakeTheOrderChosenAndTheListFollows()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long category = Convert.ToInt64(Data.AddCategory(0, "序" + name, "").Rows[0]["ID"]);
            Data.AddFile(category, "b乙" + name);
            Data.AddFile(category, "a甲" + name);
            Data.AddFile(category, "c丙" + name);
            var site = new Site();
            site.LoginAsAdmin();
            string answer = Sort(site, category, new NameValueCollection { { "Checkbox1", "on" }, { "Select1", "Subject" }, { "Order1", "Radio2" } });
            StringAssert.Contains("window.dialogArguments.GetRightWindow().document.all('AddFlag').value=1;", answer);
            StringAssert.Contains("top.left.frames[0].subHide(" + category + ",'127.0.0.1,1433','quatatix');", answer);
            string list = List(site, category);
            Assert.That(list.IndexOf("c丙" + name), Is.LessThan(list.IndexOf("b乙" + name)));
            Assert.That(list.IndexOf("b乙" + name), Is.LessThan(list.IndexOf("a甲" + name)));
            Sort(site, category, new NameValueCollection { { "Checkbox1", "on" }, { "Select1", "Subject" }, { "Order1", "Radio1" } });
            list = List(site, category);
            Assert.That(list.IndexOf("a甲" + name), Is.LessThan(list.IndexOf("b乙" + name)));
            Assert.That(list.IndexOf("b乙" + name), Is.LessThan(list.IndexOf("c丙" + name)));
            // No level checked: the entries keep the order they have.
            Sort(site, category, new NameValueCollection { { "Select1", "Subject" }, { "Order1", "Radio2" } });
            Assert.AreEqual(list, List(site, category));
        }

        [Test]
        public void TheSecondLevelTakesItsOwnDirection()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long category = Convert.ToInt64(Data.AddCategory(0, "序" + name, "").Rows[0]["ID"]);
            Data.AddFile(category, "b乙" + name, author: "同");
            Data.AddFile(category, "a甲" + name, author: "同");
            var site = new Site();
            site.LoginAsAdmin();
            // Author first (all the same), then the subject by the second level's own radio (Radio3 ascending).
            Sort(site, category, new NameValueCollection { { "Checkbox1", "on" }, { "Select1", "Author" }, { "Order1", "Radio1" },
                                                          { "Checkbox2", "on" }, { "Select2", "Subject" }, { "Order2", "Radio3" } });
            string list = List(site, category);
            Assert.That(list.IndexOf("a甲" + name), Is.LessThan(list.IndexOf("b乙" + name)));
        }

        [Test]
        public void TheSecondLevelAloneSortsTheEntries()
        {
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long category = Convert.ToInt64(Data.AddCategory(0, "序" + name, "").Rows[0]["ID"]);
            Data.AddFile(category, "a甲" + name);
            Data.AddFile(category, "b乙" + name);
            var site = new Site();
            site.LoginAsAdmin();
            Sort(site, category, new NameValueCollection { { "Select1", "Subject" }, { "Order1", "Radio1" },
                                                          { "Checkbox2", "on" }, { "Select2", "Subject" }, { "Order2", "Radio4" } });
            string list = List(site, category);
            Assert.That(list.IndexOf("b乙" + name), Is.LessThan(list.IndexOf("a甲" + name)));
        }
    }
}
