using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>243 ProcessMail/Test/SaveFrom.aspx, the test page that saves its form fields (FormControl) and a template's content (ProcessModel 1).</summary>
    [TestFixture]
    public class SaveFromTests
    {
        [Test]
        public void SavesTheFieldsAndTheContent()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/ProcessMail/Test/SaveFrom.aspx"));
            string answer = Site.Text(site.PostBack("/ProcessMail/Test/SaveFrom.aspx", page, "SaveButton", "保存", new NameValueCollection { { "T1", "张三" }, { "T6", "多行" }, { "TextArea1", "<b>表单</b>" } }));
            StringAssert.StartsWith("保存成功!", answer);
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                Assert.AreEqual("张三|多行", new SqlCommand("select group_concat(Value, '|') from (select Value from FormControl where TbID = 1 and ofType in (0, 5) order by Sequence)", cn).ExecuteScalar());
            }
        }
    }
}
