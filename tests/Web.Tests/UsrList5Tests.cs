using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 175 UserManager/usrList5.aspx?Type=, the address book to tick from: Type=Public the folder the system parameter
    /// PublicAddressbook names, another the user's own (gMyTXL&lt;uid&gt;), twelve a page, or those the key finds (查找);
    /// Ajax getUsrPhoneNum gives a user's telephone by his name.
    /// </summary>
    [TestFixture]
    public class UsrList5Tests
    {
        [Test]
        public void ThePublicAndTheOwnBookAreListedAndSearched()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            long own = Convert.ToInt64(Data.AddCategory(0, "个人" + key, "").Rows[0]["ID"]);
            long shared = Convert.ToInt64(Data.AddCategory(0, "公共" + key, "").Rows[0]["ID"]);
            Data.AddFile(own, "张三" + key, author: "总部");
            Data.AddFile(own, "李四" + key, author: "");
            Data.AddFile(shared, "王五[外]" + key);
            using (Data.SysPara("gMyTXL" + Data.Admin, own.ToString()))
            using (Data.SysPara("PublicAddressbook", shared.ToString()))
            {
                string page = Site.Text(site.Get("/UserManager/usrList5.aspx?Type=My"));
                StringAssert.Contains("张三" + key + "(总部)", page);
                StringAssert.Contains("李四" + key, page);
                StringAssert.DoesNotContain("王五" + key, page);
                string found = Site.Text(site.PostBack("/UserManager/usrList5.aspx?Type=My", page, "Button1", "查找", new NameValueCollection { { "Text1", "李四" } }));
                StringAssert.Contains("李四" + key, found);
                StringAssert.DoesNotContain("张三" + key, found);
                // With no Type, the user's own book.
                StringAssert.Contains("张三" + key, Site.Text(site.Get("/UserManager/usrList5.aspx")));
                string shown = Site.Text(site.Get("/UserManager/usrList5.aspx?Type=Public"));
                StringAssert.Contains("王五[外]" + key, shown);
                // The public book is searched, a bracket typed taken as it is.
                StringAssert.Contains("王五[外]" + key, Site.Text(site.PostBack("/UserManager/usrList5.aspx?Type=Public", shown, "Button1", "查找", new NameValueCollection { { "Text1", "五[外" } })));
            }
            Data.AddUser("赵六" + key, "13933334444");
            StringAssert.Contains("\"value\":\"13933334444\"", site.Ajax("UserManager_usrList5,Web", "getUsrPhoneNum", "[\"赵六" + key + "\"]"));
        }
    }
}
