using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>227 Client_Management/CMAddCmCat.aspx?CID=, a client added (a category marked GDBH mireMexCM) with its details.</summary>
    [TestFixture]
    public class CMAddCmCatTests
    {
        static string Add(Site site, long folder, string subject)
        {
            string path = "/Client_Management/CMAddCmCat.aspx?CID=" + folder;
            string page = Site.Text(site.Get(path));
            var fields = new NameValueCollection { { "Subject", subject }, { "Author", "张三" }, { "ZTC", "13800000001" }, { "FLH", "F1" }, { "GeogId", "北京" }, { "Tag", "重点客户" }, { "Des", "" } };
            return Site.Text(site.PostBack(path, page, "__EVENTTARGET", "ImageButton1", fields));
        }

        [Test]
        public void AddsAClientWithItsDetails()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "客户类", null).Rows[0]["ID"]);
            long client = Convert.ToInt64(Regex.Match(Add(site, folder, "壬公司"), "returnValue=(\\d+);").Groups[1].Value);
            var row = Data.Entry(client);
            Assert.AreEqual("mireMexCM", row["GDBH"]);
            Assert.AreEqual("重点客户", row["Tag"]); // 主题词
            Assert.AreEqual("13800000001", row["ZTC"]);
            Assert.AreEqual(folder, Convert.ToInt64(row["PID"]));
        }

        [Test]
        public void AnEmptyNameIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("alert('请输入文件夹名称!')", Add(site, 1, ""));
        }
    }
}
