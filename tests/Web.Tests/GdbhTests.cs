using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>205 File/gdbh.aspx?CID=, new archive numbers for the files of a category.</summary>
    [TestFixture]
    public class GdbhTests
    {
        [Test]
        public void NumbersTheCategorysFilesBySubject()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "归" + Guid.NewGuid().ToString("N").Substring(0, 6);
            long category = Convert.ToInt64(Data.AddCategory(0, name, "").Rows[0]["ID"]);
            long second = Data.AddFile(category, "b乙"), first = Data.AddFile(category, "a甲");
            string path = "/File/gdbh.aspx?CID=" + category, page = Site.Text(site.Get(path));
            StringAssert.Contains("\\" + name + "</span>", page);
            var fields = new NameValueCollection { { "__EVENTARGUMENT", "Click" }, { "text1", "WS" }, { "Text2", "3" }, { "LJFS", "Radio1" }, { "check2", "on" } };
            StringAssert.StartsWith("<script>alert('已重新编制归档编号", Site.Text(site.PostBack(path, page, "__EVENTTARGET", "Button1", fields)));
            Assert.AreEqual("WS-001", Data.Entry(first)["ArchiveNo"]);
            Assert.AreEqual("WS-002", Data.Entry(second)["ArchiveNo"]);
        }
    }
}
