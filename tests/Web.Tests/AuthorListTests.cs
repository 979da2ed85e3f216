using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>189 Property/AuthorList.aspx?CID=, the dialog that Card_TZH's author field opens: the authors of the entry's folder.</summary>
    [TestFixture]
    public class AuthorListTests
    {
        [Test]
        public void GivesBackTheAuthorPicked()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "类", null).Rows[0]["ID"]);
            Data.AddFile(folder, "一", author: "王五");
            string path = "/Property/AuthorList.aspx?CID=" + Data.AddFile(folder, "二", author: "赵六");
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("<option value=\"王五\">王五</option>", page);
            StringAssert.Contains("<option value=\"赵六\">赵六</option>", page);
            string answer = Site.Text(site.PostBack(path, page, "butSubmit", "确定", new NameValueCollection { { "DropDL", "赵六" } }));
            Assert.AreEqual("<Script>window.returnValue='赵六';window.close()</Script>", answer);
        }
    }
}
