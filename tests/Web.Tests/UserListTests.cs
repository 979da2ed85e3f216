using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>296 ProcessMail/InterNetMail/UserList.aspx, 288's 收件人 picker: the entries of the user's address book (gMyTXL&lt;uid&gt;).</summary>
    [TestFixture]
    public class UserListTests
    {
        [Test]
        public void TheAddressBookIsListed()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            long book = Convert.ToInt64(Data.AddCategory(0, "通讯录" + key, "").Rows[0]["ID"]);
            long first = Data.AddFile(book, "张三" + key, author: "总部");
            long second = Data.AddFile(book, "李四" + key);
            using (Data.SysPara("gMyTXL" + Data.Admin, book.ToString()))
            {
                string page = Site.Text(site.Get("/ProcessMail/InterNetMail/UserList.aspx"));
                StringAssert.Contains("Uid='" + first + "' CName='张三" + key + "' BM='总部'", page);
                StringAssert.Contains("Uid='" + second + "' CName='李四" + key + "'", page);
            }
        }
    }
}
