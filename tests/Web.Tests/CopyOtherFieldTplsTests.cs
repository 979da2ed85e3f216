using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>214 Property/CopyOtherFieldTpls.aspx, the dialog to pick a template category of the extra-field templates folder.</summary>
    [TestFixture]
    public class CopyOtherFieldTplsTests
    {
        [Test]
        public void ListsTheTemplateCategories()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long templates = Data.Templates("#OtherFieldTpls");
            string name = "模板" + Guid.NewGuid().ToString("N").Substring(0, 6);
            Data.AddCategory(templates, name + "甲", null);
            Data.AddCategory(templates, name + "乙", null);
            string page = Site.Text(site.Get("/Property/CopyOtherFieldTpls.aspx"));
            StringAssert.Contains(">" + name + "甲</option>", page);
            StringAssert.Contains(">" + name + "乙</option>", page);
            StringAssert.DoesNotContain("disabled", page);
        }
    }
}
