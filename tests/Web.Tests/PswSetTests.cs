using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 215 UserManager/PswSet.aspx?UID=&amp;UName=: a user's new password (every database of the list, each named with its
    /// server); the operator keeps his own session, with the new password when it is his own.
    /// </summary>
    [TestFixture]
    public class PswSetTests
    {
        static string Set(Site site, int uid, string login, string psw1, string psw2)
        {
            string path = "/UserManager/PswSet.aspx?UID=" + uid + "&UName=" + login;
            return Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "ButSubmit", "确定", new NameValueCollection { { "Psw1", psw1 }, { "Psw2", psw2 } }));
        }

        /// <summary>The user's details page (135) in the operator's session: it reads with his UID and password.</summary>
        static void StillIn(Site site, int uid, string login)
        {
            StringAssert.Contains("id=\"UCName\" type=\"text\" value=\"用户" + login + "\"", Site.Text(site.Get("/UserManager/ChMeg.aspx?UID=" + uid)));
        }

        [Test]
        public void TheUserLogsInWithTheNewPassword()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int uid = Data.Register("old", out string login);
            StringAssert.Contains("(服务器:127.0.0.1,1433,数据库:quatatix):成功!", Set(site, uid, login, "new", "new"));
            StringAssert.Contains("parent.closeWin();", new Site().Login(login, "new"));
            StillIn(site, uid, login);
        }

        [Test]
        public void TheAdministratorGivenHisOwnNewPasswordKeepsUsingTheSite()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int uid = Data.Register("old", out string login);
            try
            {
                StringAssert.Contains("数据库:quatatix):成功!", Set(site, Data.Admin, "admin", "new", "new"));
                StillIn(site, uid, login);
            }
            finally { Set(site, Data.Admin, "admin", "admin", "admin"); }
            new Site().LoginAsAdmin();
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
