using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>179 BankCard/CardAddCate.aspx?CID=, a category or folder added under the one picked (the kind its radio buttons give).</summary>
    [TestFixture]
    public class CardAddCateTests
    {
        [Test]
        public void AddsAFolderAndRefusesAnEmptyName()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long category = Convert.ToInt64(Data.AddCategory(0, "卡片类", null).Rows[0]["ID"]);
            string path = "/BankCard/CardAddCate.aspx?CID=" + category;
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("卡片类", page);
            string answer = Site.Text(site.PostBack(path, page, "__EVENTTARGET", "Button1", new NameValueCollection { { "Text1", "储蓄卡" }, { "type", "#Folder" } }));
            var row = Data.Entry(Convert.ToInt64(Regex.Match(answer, "returnValue=(\\d+);").Groups[1].Value));
            Assert.AreEqual("#Folder", row["Suffix"]);
            Assert.AreEqual(category, Convert.ToInt64(row["PID"]));
            StringAssert.Contains("alert('请输入文件夹名称!')", Site.Text(site.PostBack(path, page, "__EVENTTARGET", "Button1", new NameValueCollection { { "Text1", "" } })));
        }
    }
}
