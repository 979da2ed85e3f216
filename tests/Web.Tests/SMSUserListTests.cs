using System;
using System.Data.SqlClient;
using NUnit.Framework;
using static ZaltaTro.ClTo_A;

namespace Web.Tests
{
    /// <summary>
    /// 174 SMS/SMS_UserList.aspx[?Type=Public], the SMS recipient picker: 124's tree from the user's address book
    /// (gMyTXL&lt;uid&gt;); a ticked group gives the numbers (FLH) of the people (kind 1) in it and its groups, once each (Ajax GetMber).
    /// </summary>
    [TestFixture]
    public class SMSUserListTests
    {
        [Test]
        public void GivesTheNumbersOfAGroupAndItsGroupsOnce()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long book = Convert.ToInt64(Data.AddCategory(0, "通讯录", "").Rows[0]["ID"]);
            long group = Convert.ToInt64(Data.AddCategory(book, "同事", "").Rows[0]["ID"]);
            Person(book, "张三", "13900000011");
            Person(group, "李四", "13900000012");
            Person(group, "张三", "13900000011");
            Data.AddFile(book, "备忘");
            using (Data.SysPara("gMyTXL" + Data.Admin, book.ToString()))
                StringAssert.Contains("top: " + book + ",", Site.Text(site.Get("/SMS/SMS_UserList.aspx")));
            string numbers = site.Ajax("SMS_UserList,Web", "GetMber", "[" + book + "]");
            StringAssert.Contains("\"13900000012\"", numbers);
            Assert.AreEqual(1, numbers.Split(new[] { "13900000011" }, StringSplitOptions.None).Length - 1, numbers);
        }

        static void Person(long group, string name, string mobile)
        {
            var add = new Cls_AddFile { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "新建", ToFolderID = group, Subject = name, Suffix = ".html", Kind = 1, FLH = mobile, FileDate = DateTime.Now.ToString() };
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                var open = cn;
                open.Open();
                add.AddFile(ref open);
            }
        }
    }
}
