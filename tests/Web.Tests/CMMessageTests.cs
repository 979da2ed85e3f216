using System;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>126 Client_Management/CMMessage.aspx, the clients (GDBH mireMexCM) of a category or found by a key (with the marker FindPhoneNumber, by the phone number after it).</summary>
    [TestFixture]
    public class CMMessageTests
    {
        [Test]
        public void ListsTheClientsOfACategoryAndThoseAKeyFinds()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "客户类", null).Rows[0]["ID"]);
            string key = "K" + Guid.NewGuid().ToString("N").Substring(0, 6);
            Data.AddCategory(folder, "甲" + key, "mireMexCM");
            Data.AddCategory(folder, "乙公司", "mireMexCM");
            Data.AddCategory(folder, "丁" + key, null);
            string list = Site.Text(site.Get("/Client_Management/CMMessage.aspx?CID=" + folder));
            StringAssert.Contains("乙公司", list);
            StringAssert.Contains("添加客户", list);
            string found = Site.Text(site.Get("/Client_Management/CMMessage.aspx?Key=" + HttpUtility.UrlEncode(key)));
            StringAssert.Contains("甲" + key, found);
            StringAssert.DoesNotContain("乙公司", found);
            StringAssert.DoesNotContain("丁" + key, found);
        }

        [Test]
        public void AKeyWithThePhoneMarkerFindsTheClientByItsPhoneNumber()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "客户类", null).Rows[0]["ID"]);
            string phone = "139" + DateTime.Now.Ticks % 100000000;
            long client = Convert.ToInt64(Data.AddCategory(folder, "戊公司", "mireMexCM").Rows[0]["ID"]);
            ProImageTests.Sql("update Catalog set ZTC = '" + phone + "' where ID = " + client);
            StringAssert.Contains("戊公司", Site.Text(site.Get("/Client_Management/CMMessage.aspx?Key=FindPhoneNumber" + phone)));
        }
    }
}
