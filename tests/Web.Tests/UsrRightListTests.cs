using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 195 Right/UsrRightLIst.aspx: the rights on entries of the account picked (083's picker fills Text1 and
    /// HiddenField1), his own and his groups', ten a page (首页, 上一页, 下一页, 尾页, 转到).
    /// </summary>
    [TestFixture]
    public class UsrRightListTests
    {
        const string Page = "/Right/UsrRightLIst.aspx";

        [Test]
        public void AUsersOwnAndGroupRightsAreListedInPages()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int user = Data.Register("pw", out string login);
            UserGroupReCheck2Tests.Add(site, "g" + login, "组" + login, 0);
            int group = Convert.ToInt32(Data.Users(0, "g" + login).Rows[0]["UID"]);
            StringAssert.Contains("ok", site.Ajax("UserManager_MemberManage2,Web", "AddUser", "[" + group + "," + user + "]"));
            long folder = Convert.ToInt64(Data.AddCategory(0, "权限" + login, "").Rows[0]["ID"]);
            for (int i = 1; i <= 11; i++) Data.AddRight(Data.AddFile(folder, "文件" + i), user, 2);
            Data.AddRight(folder, group, 256);
            string page = Site.Text(site.Get(Page));
            var fields = new NameValueCollection { { "Text1", "用户" + login }, { "HiddenField1", user.ToString() } };
            string first = Site.Text(site.PostBack(Page, page, "Button1", "查询", fields));
            StringAssert.Contains("<td>权限" + login + "</td><td>256</td><td>组" + login + "</td>", first);
            StringAssert.Contains(">2</span> 页 第 <span id=\"nowno\">1</span>", first);
            StringAssert.DoesNotContain("<td>文件11</td>", first);
            string second = Site.Text(site.PostBack(Page, first, "__EVENTTARGET", "nextp", fields));
            StringAssert.Contains("<td>文件11</td><td>2</td><td>用户" + login + "</td>", second);
            StringAssert.Contains("alert('超出范围');", Site.Text(site.PostBack(Page, second, "__EVENTTARGET", "Go", new NameValueCollection { { "Text1", "用户" + login }, { "HiddenField1", user.ToString() }, { "TBno", "3" } })));
        }

        [Test]
        public void NoAccountPickedIsAskedFor()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get(Page));
            StringAssert.Contains("<script>alert('请选择账号');</script>", Site.Text(site.PostBack(Page, page, "Button1", "查询")));
        }

        [Test]
        public void The尾页BeforeAnySearchAsksForAnAccount()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get(Page));
            StringAssert.Contains("<script>alert('请选择账号');</script>", Site.Text(site.PostBack(Page, page, "__EVENTTARGET", "lastp")));
        }
    }
}
