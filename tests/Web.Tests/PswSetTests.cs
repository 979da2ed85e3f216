using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>215 UserManager/PswSet.aspx?UID=&amp;UName=: the administrator gives a user a new password (every database).</summary>
    [TestFixture]
    public class PswSetTests
    {
        static string Set(Site site, int uid, string login, string psw1, string psw2)
        {
            string path = "/UserManager/PswSet.aspx?UID=" + uid + "&UName=" + login;
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "ButSubmit", "确定", new NameValueCollection { { "Psw1", psw1 }, { "Psw2", psw2 } }));
        }

        [Test]
        public void TheUserLogsInWithTheNewPassword()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int uid = Data.Register("old", out string login);
            StringAssert.Contains(":成功!", Set(site, uid, login, "new", "new"));
            StringAssert.Contains("parent.closeWin();", new Site().Login(login, "new"));
        }

        [Test]
        public void UnequalPasswordsAreRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int uid = Data.Register("old", out string login);
            StringAssert.Contains("密码确认输入错误", Set(site, uid, login, "new", "other"));
            StringAssert.Contains("parent.closeWin();", new Site().Login(login, "old"));
        }
    }
}
