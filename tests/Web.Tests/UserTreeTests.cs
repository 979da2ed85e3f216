using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 241 TWInfoManagement/UserTree.ascx, two trees of 124's Control/UserTree/CatUserTree.ascx under the TW roots
    /// mireMexTWInfoEid and mireMexTWInfoCid. No built page declares it yet (187 EMailSend, 255 SMSSend): the trees'
    /// Ajax path is asked as their client script asks it.
    /// </summary>
    [TestFixture]
    public class UserTreeTests
    {
        [Test]
        public void TheTreeOpensACategoryAndFindsAnEntryBelow()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long units = Convert.ToInt64(Data.AddCategory(0, "单位库" + name, "").Rows[0]["ID"]);
            long group = Convert.ToInt64(Data.AddCategory(units, "分组" + name, "").Rows[0]["ID"]);
            Data.AddFile(units, "甲公司" + name);
            Data.AddFile(group, "乙公司" + name);
            string open = Ajax(site, "GetGroup", "[" + units + ",\"\"]");
            StringAssert.Contains("\"Subject\":\"分组" + name + "\",\"Suffix\":\"#Category\"", open);
            StringAssert.Contains("\"Subject\":\"甲公司" + name + "\"", open);
            StringAssert.DoesNotContain("乙公司", open);
            string found = Ajax(site, "SearchUser", "[" + units + ",\"乙公司" + name + "\",\"\"]");
            StringAssert.Contains("\"Subject\":\"乙公司" + name + "\"", found);
            StringAssert.DoesNotContain("甲公司", found);
        }

        static string Ajax(Site site, string method, string args) => System.Text.RegularExpressions.Regex.Unescape(site.Ajax("Control_UserTree_CatUserTree,Web", method, args));
    }
}
