using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>286 Property/card_of_setright.aspx?CID=&amp;Sequence=, opened by Card_OF's 授权 (301): the users who may read or write one extra field.</summary>
    [TestFixture]
    public class CardOfSetRightTests
    {
        [Test]
        public void UsersAreGivenARightChangedAndTakenAway()
        {
            int first = Data.Register("pw", out string name1), second = Data.Register("pw", out string name2);
            var site = new Site();
            site.LoginAsAdmin();
            string dialog = "/Property/card_of_setright.aspx?CID=" + CardOfTests.Entry("合同号", "1", "HT-1") + "&Sequence=0";
            string page = Site.Text(site.Get(dialog));
            page = Site.Text(site.PostBack(dialog, page, "butAddItem", "添加", new NameValueCollection { { "SelChoseUser", first.ToString() } }));
            page = Site.Text(site.PostBack(dialog, page, "butAddItem", "添加", new NameValueCollection { { "SelChoseUser", second.ToString() } }));
            string row1 = Regex.Match(page, "value=\"(" + first + "\\*0\\*\\d+)\">" + name1 + "-").Groups[1].Value, row2 = Regex.Match(page, "value=\"(" + second + "\\*0\\*\\d+)\">").Groups[1].Value;
            Assert.IsNotEmpty(row1, page);
            Assert.IsNotEmpty(row2, page);
            // 确定 with the first one's right set to 4 (修改).
            StringAssert.Contains("<Script>window.close()</Script>", Site.Text(site.PostBack(dialog, page, "UpVal", row1.Replace("*0*", "*4*") + "|" + row2 + "|")));
            page = Site.Text(site.PostBack(dialog, Site.Text(site.Get(dialog)), "butDelItem", "删除", new NameValueCollection { { "SelHasRight", row2 } }));
            StringAssert.Contains("value=\"" + row1.Replace("*0*", "*4*") + "\"", page);
            StringAssert.DoesNotContain("value=\"" + row2 + "\"", page);
            StringAssert.IsMatch("id=\"CBox4\"[^>]*checked", page);
        }

        [Test]
        public void ANameNobodyHasFindsNoOneToAdd()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string dialog = "/Property/card_of_setright.aspx?CID=" + CardOfTests.Entry("合同号", "1", "HT-1") + "&Sequence=0";
            string page = Site.Text(site.PostBack(dialog, Site.Text(site.Get(dialog)), "butFind", "查找", new NameValueCollection { { "txtFind", "没有这个人" } }));
            StringAssert.IsMatch("<select[^>]*id=\"SelChoseUser\"[^>]*>\\s*</select>", page);
            StringAssert.IsMatch("name=\"butAddItem\"[^>]*disabled", page);
        }
    }
}
