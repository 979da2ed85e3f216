using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>296 ProcessMail/InterNetMail/UserList.aspx, 288's 收件人 picker: the entries of the user's address book (gMyTXL&lt;uid&gt;, the folder his tree's 设为个人通讯录 names).</summary>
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
            using (Data.SysPara("gMyTXL" + Data.Admin, ""))
            {
                // The tree's 设为个人通讯录 on the folder (067's setstate, STATE 108).
                site.Get("/File/setstate.aspx?SV=127.0.0.1%2C1433&DB=quatatix&CID=" + book + "&STATE=108").Close();
                string page = Site.Text(site.Get("/ProcessMail/InterNetMail/UserList.aspx"));
                StringAssert.Contains("Uid='" + first + "' CName='张三" + key + "' BM='总部'", page);
                StringAssert.Contains("Uid='" + second + "' CName='李四" + key + "'", page);
            }
        }
    }
}
