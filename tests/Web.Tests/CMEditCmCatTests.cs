using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>337 Client_Management/CMEditCmCat.aspx?CID=, a client's details shown and changed.</summary>
    [TestFixture]
    public class CMEditCmCatTests
    {
        [Test]
        public void ChangesTheDetailsAndRefusesAnEmptyName()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long client = Convert.ToInt64(Data.AddCategory(0, "癸公司", "mireMexCM").Rows[0]["ID"]);
            string path = "/Client_Management/CMEditCmCat.aspx?CID=" + client;
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("value=\"癸公司\"", page);
            var fields = new NameValueCollection { { "Subject", "癸有限公司" }, { "ZTC", "010-1" } };
            StringAssert.Contains("window.returnValue=" + client, Site.Text(site.PostBack(path, page, "__EVENTTARGET", "ImageButton1", fields)));
            Assert.AreEqual("010-1", Data.Entry(client)["ZTC"]);
            StringAssert.Contains("alert('请输入客户名称!')", Site.Text(site.PostBack(path, page, "__EVENTTARGET", "ImageButton1", new NameValueCollection { { "Subject", "" } })));
            Assert.AreEqual("癸有限公司", Data.Entry(client)["Subject"]);
        }
    }
}
