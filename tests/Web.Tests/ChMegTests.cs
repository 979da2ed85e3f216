using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 135 UserManager/ChMeg.aspx?UID= (079's 修改 link): a user's registration details (GetRegUserInfo) and his
    /// attendance number (003's KQSystem.UserInfo) shown, changed and stored (UpdateUserUseInfo, SL_KQUserInfo).
    /// </summary>
    [TestFixture]
    public class ChMegTests
    {
        static NameValueCollection Details(string name, string birthday) => new NameValueCollection
        {
            { "UCName", name }, { "Select2", "女" }, { "BDay", birthday }, { "YDDH", "13955556666" }, { "Email", "a@b.c" },
            { "BGDH", "010-1" }, { "JTDH", "010-2" }, { "GZDW", "某单位" }, { "DWDZ", "某路1号" }, { "DWYB", "100001" },
            { "SZBM", "办公室" }, { "DRZW", "主任" }, { "WorkId", "W42" }, { "JTDZ", "某街2号" }, { "JTYB", "100002" }, { "Discription", "说明" },
        };

        [Test]
        public void AUsersDetailsAreChangedAndShownAgain()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int uid = Data.Register("pw", out string login);
            string page = "/UserManager/ChMeg.aspx?UID=" + uid;
            string form = Site.Text(site.Get(page));
            StringAssert.Contains("id=\"UCName\" type=\"text\" value=\"用户" + login + "\"", form);
            StringAssert.Contains("alert('资料更新成功!');", Site.Text(site.PostBack(page, form, "Button1", "保存", Details("新" + login, "1980-02-03"))));
            string again = Site.Text(site.Get(page));
            StringAssert.Contains("id=\"UCName\" type=\"text\" value=\"新" + login + "\"", again);
            StringAssert.Contains("id=\"JTDH\" type=\"text\" value=\"010-2\"", again);
            StringAssert.Contains("id=\"WorkId\" type=\"text\" value=\"W42\"", again);
            StringAssert.Contains("<option selected=\"selected\" value=\"女\">女</option>", again);
            var row = Data.Users(uid, "").Rows[0];
            Assert.AreEqual("办公室", row["SZBM"]);
            Assert.AreEqual("13955556666", row["YDDH"]);
        }
    }
}
