using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>319 AddRegUser.aspx: a new user registered (LinkButton1, after CheakV's check) in every database, then able to log in.</summary>
    [TestFixture]
    public class AddRegUserTests
    {
        /// <summary>Registers a user without an info box through the page (password pw, display name 用户 and the login); gives his UID.</summary>
        public static int Register(Site site, string login, string szbm, string drzw, string mobile, NameValueCollection more = null)
        {
            string page = Site.Text(site.Get("/AddRegUser.aspx"));
            var fields = new NameValueCollection
            {
                { "UserType", "0" }, { "UserName", login }, { "UserCName", "用户" + login }, { "UserPsw", "pw" }, { "UserPsw2", "pw" },
                { "SZBM", szbm }, { "DRZW", drzw }, { "YDDH", mobile },
            };
            if (more != null) fields.Add(more);
            string answer = Site.Text(site.PostBack("/AddRegUser.aspx", page, "__EVENTTARGET", "LinkButton1", fields));
            StringAssert.Contains("(quatatix):成功!", answer);
            return Convert.ToInt32(Data.Users(0, login).Rows[0]["UID"]);
        }

        [Test]
        public void ANewUserIsRegisteredAndLogsIn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string login = "r" + Guid.NewGuid().ToString("N").Substring(0, 8);
            int uid = Register(site, login, "办公室", "主任", "13900000001", new NameValueCollection
            {
                { "BDay", "1980-02-03" }, { "SFZH", "110101198002030011" }, { "BGDH", "010-1" }, { "DWYB", "100001" }, { "JTDH", "010-2" }, { "JTDZ", "某街2号" }, { "JTYB", "100002" },
            });
            Assert.AreEqual("办公室", Data.Users(uid, "").Rows[0]["SZBM"]);
            // All of it is kept: 135's form shows it, and the ID number.
            string details = Site.Text(site.Get("/UserManager/ChMeg.aspx?UID=" + uid));
            foreach (string field in new[] { "BGDH\" type=\"text\" value=\"010-1", "DWYB\" type=\"text\" value=\"100001", "JTDH\" type=\"text\" value=\"010-2",
                                             "JTDZ\" type=\"text\" value=\"某街2号", "JTYB\" type=\"text\" value=\"100002", "BDay\" type=\"text\" value=\"" + new DateTime(1980, 2, 3).ToShortDateString() })
                StringAssert.Contains("id=\"" + field + "\"", details);
            Assert.AreEqual("110101198002030011", Data.RegUser(uid)["SFZ"]);
            StringAssert.Contains("parent.closeWin();", new Site().Login(login, "pw"));
        }

        [Test]
        public void CheakVRefusesATakenNameAndUnequalPasswords()
        {
            var site = new Site();
            site.LoginAsAdmin();
            Site.Text(site.Get("/AddRegUser.aspx"));
            string answer = Regex.Unescape(site.Ajax("AddRegUser,Web", "CheakV", "[\"\",\"admin\",\"新名字\",\"a\",\"b\",\"\",false]"));
            StringAssert.Contains("-你的用户名已经存在", answer);
            StringAssert.Contains("-密码和校验密码不一致", answer);
        }
    }
}
