using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 191 UserManager/usergroup.aspx, the group form: new (action=0, what 052's 返回 posts back) or a group's details to
    /// change (action=2&amp;UsrN=, as 079 links it), posted on to 052's UserGroup_ReCheck2.aspx.
    /// </summary>
    [TestFixture]
    public class UserGroupTests
    {
        [Test]
        public void TheFormShowsAGroupToChangeAndPostsItOn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "g" + Guid.NewGuid().ToString("N").Substring(0, 8);
            StringAssert.Contains("成功!", UserGroupReCheck2Tests.Add(site, name, "组" + name, 0));
            int uid = Convert.ToInt32(Data.Users(0, name).Rows[0]["UID"]);
            string page = Site.Text(site.Get("/UserManager/usergroup.aspx?UID=" + uid + "&UsrN=" + name + "&action=2"));
            StringAssert.Contains("<title>修改组</title>", page);
            StringAssert.Contains("action=\"UserGroup_ReCheck2.aspx?action=2\"", page);
            StringAssert.Contains("name=\"UID\" value=\"" + uid + "\"", page);
            StringAssert.Contains("id=\"GroupCName\" type=\"text\" value=\"组" + name + "\"", page);
        }

        [Test]
        public void BackFromTheCheckTheNewFormKeepsWhatWasTyped()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Post("/UserManager/usergroup.aspx?action=0&pid=7", new NameValueCollection { { "Text1", "grp" }, { "Text2", "某组" }, { "TEXTAREA1", "说明" } }));
            StringAssert.Contains("<title>新增组</title>", page);
            StringAssert.Contains("action=\"UserGroup_ReCheck2.aspx?action=0\"", page);
            StringAssert.Contains("id=\"pid\" type=\"hidden\" value=\"7\"", page);
            StringAssert.Contains("id=\"GroupCName\" type=\"text\" value=\"某组\"", page);
            StringAssert.Contains(">说明</textarea>", page);
        }
    }
}
