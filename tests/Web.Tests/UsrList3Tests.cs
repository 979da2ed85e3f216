using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 077 UserManager/usrList3.aspx, the user's address book (the folder his system parameter gMyTXL&lt;uid&gt; names,
    /// 067's setstate 108): its entries by name (author-subject term), the first 30, or those the key finds (查找), their
    /// FLH (or the query's ColName) as the values; Ajax getUsrPhoneNum gives a user's telephone by his name.
    /// </summary>
    [TestFixture]
    public class UsrList3Tests
    {
        const string Page = "/UserManager/usrList3.aspx?ColName=ID";

        [Test]
        public void TheAddressBookIsListedAndSearched()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            long book = Convert.ToInt64(Data.AddCategory(0, "通讯录" + key, "").Rows[0]["ID"]);
            long first = Data.AddFile(book, "张三" + key, author: "总部");
            long second = Data.AddFile(book, "李四" + key, author: "");
            Data.AddFile(book, "王五[外]" + key);
            using (Data.SysPara("gMyTXL" + Data.Admin, book.ToString()))
            {
                string page = Site.Text(site.Get(Page));
                StringAssert.Contains("<option value=\"" + first + "\">张三" + key + "(总部-)</option>", page);
                StringAssert.Contains("<option value=\"" + second + "\">李四" + key + "</option>", page);
                string found = Site.Text(site.PostBack(Page, page, "Button1", "查找", new NameValueCollection { { "Text1", "李四" } }));
                StringAssert.Contains("李四" + key, found);
                StringAssert.DoesNotContain("张三" + key, found);
                // A bracket or wildcard typed in the box is taken as it is.
                StringAssert.Contains("王五[外]" + key, Site.Text(site.PostBack(Page, page, "Button1", "查找", new NameValueCollection { { "Text1", "五[外" } })));
            }
            Data.AddUser("王五" + key, "13922223333");
            StringAssert.Contains("\"value\":\"13922223333\"", site.Ajax("UserManager_usrList3,Web", "getUsrPhoneNum", "[\"王五" + key + "\"]"));
        }
    }
}
