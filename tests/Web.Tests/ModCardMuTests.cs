using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>287 Property/modcardmu.aspx?CID=, an entry's display styles and extra fields, reached by its address.</summary>
    [TestFixture]
    public class ModCardMuTests
    {
        const string Type = "Property_Card_Mu,Web";

        [Test]
        public void AStyleSavedOnAFolderShowsOnItsFilesCards()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "样式", null).Rows[0]["ID"]);
            long file = Data.AddFile(folder, "文件一");
            StringAssert.Contains("Property_Card_Mu", Site.Text(site.Get("/Property/modcardmu.aspx?CID=" + folder)));
            site.Ajax(Type, "AddDisp", "[" + folder + ",\"Subject,Author\",\"题名,作者\",0,1]");
            StringAssert.Contains("\"FieldName\":\"Subject,Author\"", site.Ajax(Type, "GetDisp", "[" + file + ",\"\"]"));
            string card = Site.Text(site.Get("/Property/Card_TZH.aspx?ItemID=" + file));
            StringAssert.Contains(">题名</span>", card);
            StringAssert.DoesNotContain("txtTag", card);
        }

        [Test]
        public void ExtraFieldsAreTakenFromAnotherEntryButNotFromOneThatIsNot()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long from = Convert.ToInt64(Data.AddCategory(0, "甲", null).Rows[0]["ID"]);
            long to = Convert.ToInt64(Data.AddCategory(0, "乙", null).Rows[0]["ID"]);
            string zymb = "/Property/card_of_zymb.aspx?CID=" + from;
            site.PostBack(zymb, Site.Text(site.Get(zymb)), "sItem", "经办人|$,1|$,|$,|$,*", new System.Collections.Specialized.NameValueCollection { { "OldSeqs", "0" } }).Close();
            StringAssert.Contains("\"value\":true", site.Ajax(Type, "OFtao_right", "[" + to + "]"));
            site.Ajax(Type, "Chanfrom_Of", "[" + from + "," + to + "]");
            StringAssert.Contains("\"Name\":\"经办人\"", site.Ajax(Type, "GetListOF", "[" + to + "]"));
            site.Ajax(Type, "Chanfrom_Of", "[999999999," + to + "]");
            StringAssert.Contains("\"Name\":\"经办人\"", site.Ajax(Type, "GetListOF", "[" + to + "]"));
        }
    }
}
