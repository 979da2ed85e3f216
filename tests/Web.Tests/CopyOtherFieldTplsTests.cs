using System;
using System.Data.SqlClient;
using NUnit.Framework;
using ZaltaTro;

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
            long templates = TemplatesFolder();
            string name = "模板" + Guid.NewGuid().ToString("N").Substring(0, 6);
            Data.AddCategory(templates, name + "甲", null);
            Data.AddCategory(templates, name + "乙", null);
            string page = Site.Text(site.Get("/Property/CopyOtherFieldTpls.aspx"));
            StringAssert.Contains(">" + name + "甲</option>", page);
            StringAssert.Contains(">" + name + "乙</option>", page);
            StringAssert.DoesNotContain("disabled", page);
        }

        /// <summary>The first folder of extra-field templates (the one the dialog lists), made when there is none.</summary>
        static long TemplatesFolder()
        {
            var exec = new ClTo_E.Cls_ExecFunc { OperationUid = Data.Admin, Password = Data.Hash("admin"), XType = "#OtherFieldTpls" };
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var rows = exec.ExecFunc(cn).Rows;
                if (rows.Count > 0) return Convert.ToInt64(rows[0]["ID"]);
            }
            return Convert.ToInt64(Data.AddCategory(0, "附加属性模板", null, suffix: "#OtherFieldTpls").Rows[0]["ID"]);
        }
    }
}
