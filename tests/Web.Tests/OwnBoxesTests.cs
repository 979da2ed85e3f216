using System;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// An ordinary user's own boxes: a user made through 319 AddRegUser with 有信息箱 gets his info box; logged in, he makes
    /// folders his send box (the tree's 107), address book (108) and inbox (37) through 067's setstate.aspx, which 223, 288,
    /// 296 and 185 read; the forum (36), the notice box (38) and the pre-archive box (39) stay the administrator's to set.
    /// </summary>
    [TestFixture]
    public class OwnBoxesTests
    {
        const string Db = "SV=127.0.0.1%2C1433&DB=quatatix";

        /// <summary>Registers a user through 319 with 有信息箱 in organisation org (password pw); gives his UID.</summary>
        static int RegisterWithBox(Site admin, string login, long org)
        {
            string page = Site.Text(admin.Get("/AddRegUser.aspx"));
            var fields = new NameValueCollection { { "UserType", "1" }, { "ZZID", org.ToString() }, { "UserName", login }, { "UserCName", "员工" + login }, { "UserPsw", "pw" }, { "UserPsw2", "pw" } };
            StringAssert.Contains("(quatatix):成功!", Site.Text(admin.PostBack("/AddRegUser.aspx", page, "__EVENTTARGET", "LinkButton1", fields)));
            return Convert.ToInt32(Data.Users(0, login).Rows[0]["UID"]);
        }

        /// <summary>A user made through 319 with his info box (box), logged in.</summary>
        static Site NewUser(out string login, out long box)
        {
            var admin = new Site();
            admin.LoginAsAdmin();
            login = "b" + Guid.NewGuid().ToString("N").Substring(0, 8);
            long org = Convert.ToInt64(Data.AddCategory(0, login + "部", "mireMexOrg").Rows[0]["ID"]);
            box = Data.BoxOf(RegisterWithBox(admin, login, org), "pw");
            var site = new Site();
            StringAssert.Contains("parent.closeWin();", site.Login(login, "pw"));
            return site;
        }

        /// <summary>A new user, logged in, with his mail account (311) and a folder in his box (name and his login) made his box by the tree menu's item no.</summary>
        static Site MailUser(string name, int no, out string login, out long folder)
        {
            var site = NewUser(out login, out long box);
            folder = Folder(box, name + login);
            SetState(site, folder, no);
            MailSetUserTests.SetAccount(site, login);
            return site;
        }

        static long Folder(long under, string subject) { return Convert.ToInt64(Data.AddCategory(under, subject, "").Rows[0]["ID"]); }

        /// <summary>The tree's setState for menu item no on the folder: 067's setstate.aspx.</summary>
        static void SetState(Site site, long folder, int no) { Site.Text(site.Get("/File/setstate.aspx?" + Db + "&CID=" + folder + "&STATE=" + no)); }

        static string RootProps(Site site) { return Site.Text(site.Get("/Property/rootprops.aspx?" + Db)); }

        /// <summary>The subjects of the folder's entries as 131 FileList.aspx lists them (its script's Ajax calls).</summary>
        static string Listed(Site site, long folder)
        {
            Site.Text(site.Get("/FileList/Filelist.aspx?" + Db + "&CID=" + folder));
            var ids = Regex.Matches(site.Ajax("File_FileList_FileList,Web", "openCatlog", "[" + folder + ",\"Subject\"]"), "\\{\"ID\":(\\d+)").Cast<Match>().Select(m => m.Groups[1].Value);
            return site.Ajax("File_FileList_FileList,Web", "GetCatlog", "[\"" + string.Join(",", ids) + "\",[\"Subject\"]]");
        }

        [Test]
        public void UsersMadeWithAnInfoBoxHaveItAndLandOnIt()
        {
            var admin = new Site();
            admin.LoginAsAdmin();
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            long org = Convert.ToInt64(Data.AddCategory(0, key + "部", "mireMexOrg").Rows[0]["ID"]);
            RegisterWithBox(admin, "c" + key, org);
            int second = RegisterWithBox(admin, "d" + key, org);
            string list = Listed(admin, org);
            StringAssert.Contains("员工c" + key, list);
            StringAssert.Contains("员工d" + key, list);
            using (Data.SysPara("MisAllCtrl", "0"))
            using (Data.SysPara("MisInfoBox", "1"))
            {
                var site = new Site();
                site.Login("d" + key, "pw");
                StringAssert.Contains("personal_In.aspx?SV=127.0.0.1,1433&amp;DB=quatatix&amp;CID=" + Data.BoxOf(second, "pw"), Site.Text(site.Get("/MisFrame/manage.aspx")));
            }
        }

        [Test]
        public void TheTreesMenuMakesAFolderTheForum()
        {
            var admin = new Site();
            admin.LoginAsAdmin();
            string tree = Site.Text(admin.Get("/MisFrame/tree.aspx"));
            StringAssert.Contains("if (no == 37) setState(sv, db, id, 37);", tree);
            StringAssert.Contains("if (no == 36 && confirm(\"设为论坛目录?\")) setState(sv, db, id, 36);", tree);
            string key = Guid.NewGuid().ToString("N").Substring(0, 8);
            long forum = Folder(0, "论坛" + key);
            using (Data.SysPara("gBbsID", ""))
            {
                SetState(admin, forum, 36);
                StringAssert.Contains("<td>论坛目录:</td><td>\\论坛" + key + "</td>", RootProps(admin));
            }
        }

        [Test]
        public void AnOrdinaryUserSetsHisOwnBoxes()
        {
            var site = NewUser(out string login, out long box);
            long send = Folder(box, "发件箱" + login), book = Folder(box, "通讯录" + login), inbox = Folder(box, "收件箱" + login);
            Data.AddFile(book, "张三" + login, author: "总部");
            Data.AddFile(book, "李四" + login);
            StringAssert.Contains("rpWin.setState(", DefArcPreBoxTests.Confirm(site, "107", send));
            SetState(site, book, 108);
            SetState(site, inbox, 37);
            string props = RootProps(site);
            StringAssert.Contains("<td>发件箱:</td><td>\\" + login + "部\\员工" + login + "\\发件箱" + login + "</td>", props);
            StringAssert.Contains("<td>收件箱:</td><td>\\" + login + "部\\员工" + login + "\\收件箱" + login + "</td>", props);
            SetState(site, box, 37);
            StringAssert.Contains("<td>收件箱:</td><td>\\" + login + "部\\员工" + login + "</td>", RootProps(site));
            string book296 = Site.Text(site.Get("/ProcessMail/InterNetMail/UserList.aspx"));
            StringAssert.Contains("CName='张三" + login + "' BM='总部'", book296);
            StringAssert.Contains("CName='李四" + login + "'", book296);
        }

        [Test]
        public void AnOrdinaryUserCannotSetWhatIsEveryones()
        {
            var site = NewUser(out string login, out long box);
            using (Data.SysPara("gBbsID", ""))
            using (Data.SysPara("gAID", ""))
            using (Data.SysPara("gARCpreID", ""))
            {
                foreach (int no in new[] { 36, 38, 39 }) SetState(site, box, no);
                string props = RootProps(site);
                foreach (string name in new[] { "公告目录", "预立卷目录", "论坛目录" })
                    StringAssert.Contains("<td>" + name + ":</td><td>未设置</td>", props);
            }
        }

        [Test]
        public void AnOrdinaryUsersLetterIsFiledInHisSendBoxAndSent()
        {
            var site = MailUser("发件箱", 107, out string login, out long send);
            const string Page = "/ProcessMail/InterNetMail/NewMail.aspx";
            var fields = new NameValueCollection { { "Mailto", login + "@localhost" }, { "Subject", "问候" + login }, { "TxtBox", "<p>你好</p>" } };
            StringAssert.Contains("邮件发送成功", Site.Text(site.PostBack(Page, Site.Text(site.Get(Page)), "ImageButton1", "发送", fields)));
            StringAssert.Contains("问候" + login, Listed(site, send));
            string mails = Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../../data/test/mail", login);
            StringAssert.Contains("你好", File.ReadAllText(Directory.GetFiles(mails)[0]));
        }

        [Test]
        public void TheChosenLetterIsCopiedIntoHisInbox()
        {
            var site = MailUser("收件箱", 37, out string login, out long inbox);
            MailBoxTests.Receive(login, "一" + login);
            MailBoxTests.Receive(login, "二" + login);
            const string Page = "/ProcessMail/InterNetMail/MailBox.aspx";
            string page = Site.Text(site.Get(Page));
            StringAssert.Contains("1个文件成功复制!", Site.Text(site.PostBack(Page, page, "__EVENTTARGET", "Copy", new NameValueCollection { { "checkbox", "2" } })));
            string list = Listed(site, inbox);
            StringAssert.Contains("二" + login, list);
            StringAssert.DoesNotContain("一" + login, list);
        }
    }
}
