using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>353 Client_Management/CMAddCat.aspx?CID=, a category folder added under the clients' one.</summary>
    [TestFixture]
    public class CMAddCatTests
    {
        [Test]
        public void AddsAFolderAndRefusesAnEmptyName()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "客户类", null).Rows[0]["ID"]);
            string path = "/Client_Management/CMAddCat.aspx?CID=" + folder;
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("客户类", page);
            string answer = Site.Text(site.PostBack(path, page, "__EVENTTARGET", "Button1", new NameValueCollection { { "Text1", "华北" } }));
            long added = Convert.ToInt64(Regex.Match(answer, "returnValue=(\\d+);").Groups[1].Value);
            Assert.AreEqual(folder, Convert.ToInt64(Data.Entry(added)["PID"]));
            StringAssert.Contains("alert('请输入文件夹名称!')", Site.Text(site.PostBack(path, page, "__EVENTTARGET", "Button1", new NameValueCollection { { "Text1", "" } })));
        }
    }
}
