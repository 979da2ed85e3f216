using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>278 File/categoryrightlist.aspx?CID=: the users with rights on an entry, ten a page.</summary>
    [TestFixture]
    public class CategoryRightListTests
    {
        [Test]
        public void TheUsersWithRightsAreListed()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Convert.ToInt64(Data.AddCategory(0, "权限目录", "").Rows[0]["ID"]);
            int a = Data.AddUser("甲" + cid, ""), b = Data.AddUser("乙" + cid, "");
            Data.AddRight(cid, a, 4);
            Data.AddRight(cid, b, 12);
            string page = Site.Text(site.Get("/File/categoryrightlist.aspx?CID=" + cid));
            StringAssert.Contains("题名: 权限目录", page);
            StringAssert.Contains("<td>甲" + cid + "</td>", page);
            StringAssert.Contains("<td>乙" + cid + "</td>", page);
            StringAssert.Contains("第<span id=\"nowno\">1</span>页 共<span id=\"count\">1</span>页", page);
        }
    }
}
