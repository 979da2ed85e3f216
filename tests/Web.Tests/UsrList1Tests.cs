using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 083 UserManager/usrList1.aspx, the single-select user picker: 142's user tree (Control/UserTree/UserTree.ascx)
    /// with users only (IsMember=0), a row's click running the page's a(CName, Phone).
    /// </summary>
    [TestFixture]
    public class UsrList1Tests
    {
        [Test]
        public void ThePickerListsTheUsersFoundWithItsOnclick()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/UserManager/usrList1.aspx"));
            StringAssert.Contains("Control_UserTree_UserTree.GetUser(key, \"a(this.CName,this.Phone);\",\n            \"DRZW\", \"IsMember=0\");", page.Replace("\r", ""));
            StringAssert.Contains("<script type=\"text/javascript\">UserTree1_SearUser(document.getElementById('UserTree1_FindText').value);</script>", page);
            StringAssert.Contains("function a(CName, Phone)", page);
        }
    }
}
