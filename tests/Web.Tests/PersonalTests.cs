using System;
using System.Data;
using System.Data.SqlClient;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.Security;
using NUnit.Framework;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_U;

namespace Web.Tests
{
    /// <summary>
    /// 258 MisFrame/personal_In.aspx, the user's desktop that the main frame opens in its right frame
    /// (MisInfoBox on, version NETWEB), and 259 MisFrame/personal_Out.aspx, the page of a user's info box
    /// (version MYINFOBOX): what they list is put in through the program's own data classes.
    /// </summary>
    [TestFixture]
    public class PersonalTests
    {
        [Test]
        public void TheMainFrameOpensTheDesktopWithThePendingMail()
        {
            int uid = Data.Register("pw", out string name);
            long mail = Data.AddFile(0, "审批 " + name);
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, uid, "会签").Rows[0]["MailID"]);
            Data.SetProcessState(mail, mailId, 1);
            using (Data.SysPara("MisAllCtrl", "0"))
            using (Data.SysPara("MisInfoBox", "1"))
            using (Data.SysPara("MisMailBox", "1"))
            {
                string page = Desktop(name, uid);
                StringAssert.Contains("待办事宜", page);
                StringAssert.Contains("会签:<a href='../ProcessMail/MailView_new.aspx?CID=" + mail + "&BatChID=1&MailID=" + mailId + "&Sequence=1' title='审批 " + name + "'", page);
                StringAssert.Contains("共1件,0件过期未办", page);
                StringAssert.Contains("<span id=\"Cat_Name\">用户" + name + "</span>", page);
            }
        }

        [Test]
        public void WithoutTheMailboxTheDesktopShowsTheLatestNotices()
        {
            int uid = Data.Register("pw", out string name);
            long notices = Convert.ToInt64(Data.AddCategory(0, "公告栏", "").Rows[0]["ID"]);
            long notice = Data.AddFile(notices, "通知" + name);
            using (Data.SysPara("gAID", notices.ToString()))
            using (Data.SysPara("MisAllCtrl", "0"))
            using (Data.SysPara("MisInfoBox", "1"))
            using (Data.SysPara("MisMailBox", "0"))
            {
                string page = Desktop(name, uid);
                StringAssert.Contains("最新公告", page);
                StringAssert.Contains("<a href='../File/readfile.aspx?CID=" + notice + "' target='_blank' title='通知" + name + "'>", page);
                StringAssert.Contains("../FileList/Filelist.aspx?SV=127.0.0.1%2c1433&DB=quatatix&CID=" + notices, page);
                StringAssert.Contains("共1件", page);
            }
        }

        [Test]
        public void TheBoxPageListsItsArticlesAndPostsButNoFolders()
        {
            int uid = Data.Register("pw", out string name);
            long box = Data.BoxOf(uid, "pw");
            long articles = Convert.ToInt64(Data.AddCategory(box, "我的文章", "mireMexMyArt", uid, "pw").Rows[0]["ID"]);
            long posts = Convert.ToInt64(Data.AddCategory(box, "交流区", "mireMexMyComm", uid, "pw").Rows[0]["ID"]);
            long article = Data.AddFile(articles, "文章" + name, uid, "pw");
            long post = Data.AddFile(posts, "帖子" + name, uid, "pw");
            Data.AddCategory(articles, "草稿" + name, "", uid, "pw");
            var site = new Site();
            StringAssert.Contains("parent.closeWin();", site.Login(name, "pw"));
            string page = Site.Text(site.Get("/MisFrame/personal_Out.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=" + box));
            StringAssert.Contains("<span id=\"Cat_Name\">用户" + name + "</span>", page);
            StringAssert.Contains("<b>我的文章</b>", page);
            StringAssert.Contains("<a href='../Blog/MyArticle.aspx?CID=" + box + "' target='_self'>", page);
            StringAssert.Contains("<a href='../file/readfile.aspx?CID=" + article + "' target='_blank'>文章" + name + "</a>", page);
            StringAssert.Contains("<a href='../Blog/ExchangeZone.aspx?CID=" + box + "' target='_self'>", page);
            StringAssert.Contains("<a href='../file/readfile.aspx?CID=" + post + "' target='_blank'>帖子" + name + "</a>", page);
            StringAssert.DoesNotContain("草稿" + name, page);
        }

        [Test]
        public void AnotherDatabaseInTheBoxPagesAddressIsNotRead()
        {
            int uid = Data.Register("pw", out string name);
            var site = new Site();
            StringAssert.Contains("parent.closeWin();", site.Login(name, "pw"));
            string page = Site.Text(site.Get("/MisFrame/personal_Out.aspx?SV=127.0.0.1,1433&DB=mingcheng&CID=" + Data.BoxOf(uid, "pw")));
            StringAssert.Contains("<span id=\"Cat_Name\">用户" + name + "</span>", page);
        }

        /// <summary>Logs in as the user and opens the right frame that the main frame gives him.</summary>
        static string Desktop(string name, int uid)
        {
            var site = new Site();
            StringAssert.Contains("parent.closeWin();", site.Login(name, "pw"));
            string frame = Regex.Match(Site.Text(site.Get("/MisFrame/manage.aspx")), "src=\"(personal_In\\.aspx\\?[^\"]*)\"").Groups[1].Value;
            Assert.AreEqual("personal_In.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=" + Data.BoxOf(uid, "pw"), HttpUtility.HtmlDecode(frame));
            return Site.Text(site.Get("/MisFrame/" + HttpUtility.HtmlDecode(frame)));
        }
    }

    /// <summary>The test data, put in as the program puts it in: through ZaltaTro's classes, on the site's database.</summary>
    static class Data
    {
        public const int Admin = 10001;
        public static string Hash(string password) { return FormsAuthentication.HashPasswordForStoringInConfigFile(password, "MD5"); }

        static T With<T>(Func<SqlConnection, T> job)
        {
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            try { return job(cn); } finally { cn.Dispose(); }
        }

        /// <summary>Registers a new user (login name <paramref name="name"/>, display name 用户 and that) with his info box, as the registration page does; gives his UID.</summary>
        public static int Register(string password, out string name)
        {
            string login = name = "u" + Guid.NewGuid().ToString("N").Substring(0, 8);
            var reg = new Cls_AddRegUser { UserName = login, UserCName = "用户" + login, Password = Hash(password) + ",#$#mireMexUser,###NETWEB" };
            return Convert.ToInt32(With(cn => reg.AddRegUser(ref cn)).Rows[0]["UID"]);
        }

        /// <summary>Adds a group (login name <paramref name="name"/>) with those members, as the group manager does; gives its UID.</summary>
        public static int AddGroup(string name, params int[] members)
        {
            var add = new Cls_AddUser { OperationUid = Admin, Password = Hash("admin"), UidMode = "50000", Name = name, CName = name };
            int group = Convert.ToInt32(With(cn => add.AddUser(ref cn)).Rows[0]["UID"]);
            foreach (int m in members)
            {
                var join = new Cls_AddGroupMembers { OperationUid = Admin, Password = Hash("admin"), GroupUid = group, MemberUid = m };
                With(cn => join.AddGroupMembers(ref cn));
            }
            return group;
        }

        /// <summary>The template folder of that suffix (#FileTpls, #OtherFieldTpls, #RptTpls) that a new database holds, as the pages find it.</summary>
        public static long Templates(string suffix)
        {
            var exec = new ZaltaTro.ClTo_E.Cls_ExecFunc { OperationUid = Admin, Password = Hash("admin"), XType = suffix };
            return Convert.ToInt64(With(cn => exec.ExecFunc(cn)).Rows[0]["ID"]);
        }

        /// <summary>User <paramref name="uid"/>'s registration details as GetRegUserInfo gives them to the administrator.</summary>
        public static DataRow RegUser(int uid)
        {
            var reg = new Cls_GetRegUser { OperationUid = Admin, Password = Hash("admin"), UID = uid };
            return With(cn => reg.GetRegUser(ref cn)).Rows[0];
        }

        public static long BoxOf(int uid, string password)
        {
            var reg = new Cls_GetRegUser { OperationUid = uid, Password = Hash(password), UID = uid };
            return Convert.ToInt64(With(cn => reg.GetRegUser(ref cn)).Rows[0]["CID"]);
        }

        public static DataTable AddCategory(long under, string subject, string tag, int uid = Admin, string password = "admin", string suffix = "#Category", short kind = 0, short mode = 1)
        {
            var add = new Cls_AddCategory { OperationUid = uid, Password = Hash(password), Operation = "新建类型", CategoryName = subject, CategoryTag = tag, ToID = under, CategorySuffix = suffix, Mode = mode, Tier = 1, Author = "test", Kind = kind };
            return With(cn => add.AddCategory(ref cn));
        }

        public static long AddFile(long folder, string subject, int uid = Admin, string password = "admin", string author = "test", DateTime? date = null, string suffix = ".html")
        {
            var add = new Cls_AddFile { OperationUid = uid, Password = Hash(password), Operation = "新建", ToFolderID = folder, Subject = subject, Suffix = suffix, Author = author, FileDate = (date ?? DateTime.Now).ToString() };
            return Convert.ToInt64(With(cn => add.AddFile(ref cn)).Rows[0]["ID"]);
        }

        /// <summary>Sends step <paramref name="sequence"/> (1 unless given) of batch 1 of process mail <paramref name="mail"/> to user <paramref name="uid"/>, from the administrator.</summary>
        public static DataTable AddMailTo(long mail, int uid, string process, short sequence = 1)
        {
            var add = new Cls_AddMailTo { OperationUid = Admin, Password = Hash("admin"), CID = mail, Batch = 1, Sequence = sequence, UID = uid, Process = process, Receiver = "收件人", MailToTime = DateTime.Now };
            return With(cn => add.AddMailTo(ref cn));
        }

        /// <summary>The steps of batch <paramref name="batch"/> of process mail <paramref name="mail"/> in their order, as getmailto gives them.</summary>
        public static DataTable Steps(long mail, short batch)
        {
            var get = new Cls_GetMailTo { OperationUid = Admin, Password = Hash("admin"), CID = mail, Batch = batch };
            return With(cn => get.GetMailTo(ref cn));
        }

        /// <summary>Catalogue entry <paramref name="id"/> as getcatalog gives it (ArchiveNo, MjID, BGQX ...).</summary>
        public static DataRow Entry(long id)
        {
            var get = new Cls_GetCatalog { OperationUid = Admin, Password = Hash("admin"), CID = id };
            return With(cn => get.GetCatalog(ref cn)).Rows[0];
        }

        /// <summary>Sets column <paramref name="field"/> of entry <paramref name="id"/>, as 208's dialog sets its Category_No.</summary>
        public static void SetField(long id, string field, string value)
        {
            var set = new ZaltaTro.ClTo_R.Cls_ReFieldValue { OperationUid = Admin, Password = Hash("admin"), ID = id, FieldName = field, FieldValue = value };
            With(cn => set.ReFieldValue(ref cn));
        }

        /// <summary>Adds an attachment (its content <paramref name="content"/>) to batch 1 of process mail <paramref name="mail"/>, as the mail's attachment dialog does; gives its Sequence.</summary>
        public static short AddMailAttach(long mail, string subject, byte[] content)
        {
            var add = new Cls_AddMail_Attach { OperationUid = Admin, Password = Hash("admin"), CID = mail, Batch = 1, Subject = subject, Suffix = ".txt", Size = content.Length, FileDate = DateTime.Now };
            return With(cn =>
            {
                DataRow row = add.AddMail_Attach(ref cn).Rows[0];
                ZaltaTro.ClToMod.rsToBin(new System.IO.MemoryStream(content), Convert.ToInt64(row["ID"]), Admin, ".txt", "Mail_Attach", cn, "", Convert.ToInt16(row["Sequence"]));
                return Convert.ToInt16(row["Sequence"]);
            });
        }

        /// <summary>The content of attachment <paramref name="sequence"/> of batch 1 of process mail <paramref name="mail"/>.</summary>
        public static byte[] MailAttachContent(long mail, short sequence)
        {
            return With(cn => (byte[])new SqlCommand("select ConTent from Mail_Attach where CID = @CID and Batch = 1 and Sequence = @Sequence", cn) { Parameters = { new SqlParameter("@CID", mail), new SqlParameter("@Sequence", sequence) } }.ExecuteScalar());
        }

        /// <summary>The users and groups GetUsers gives as the administrator asks: mode 0 by name, a group's members by its UID and "MemberList".</summary>
        public static DataTable Users(int mode, string name)
        {
            var get = new Cls_GetUsers { OperationUid = Admin, Password = Hash("admin"), Mode = mode, Name = name };
            return With(cn => get.GetUsers(ref cn));
        }

        /// <summary>Adds a user (login "t" and a new name, display name cname, telephone tel) as the administrator does; gives his UID.</summary>
        public static int AddUser(string cname, string tel)
        {
            var add = new Cls_AddUser { OperationUid = Admin, Password = Hash("admin"), UidMode = "0", Name = "t" + Guid.NewGuid().ToString("N").Substring(0, 8), CName = cname, Tel = tel };
            return Convert.ToInt32(With(cn => add.AddUser(ref cn)).Rows[0]["UID"]);
        }

        /// <summary>Gives user or group uid the right bits on entry cid, as the rights page does.</summary>
        public static int AddRight(long cid, int uid, int right)
        {
            var add = new Cls_AddUserRight { OperationUid = Admin, Password = Hash("admin"), ID = cid, Uid = uid, Slrole = right };
            return With(cn => add.AddUserRight(ref cn));
        }

        /// <summary>Sets a system parameter as the administrator does; the value it had comes back when the result is disposed.</summary>
        public static IDisposable SysPara(string name, string value)
        {
            var get = new Cls_GetSysPara { OperationUid = Admin, Password = Hash("admin"), SysPara = name };
            string before = With(cn => get.GetSysPara(ref cn)) ?? "";
            Set(name, value);
            return new Restore(() => Set(name, before));
        }

        static void Set(string name, string value)
        {
            var set = new Cls_UpdateQuatatix_Sys { OperationUid = Admin, Password = Hash("admin"), InfoName = name, InfoValue = value };
            Assert.AreEqual(1, With(cn => set.UpdateQuatatix_Sys(ref cn)), name);
        }

        /// <summary>Step <paramref name="mailId"/> (batch 1, step 1) of process mail <paramref name="mail"/> takes state <paramref name="state"/>, as 003's NewMail sets the writer's step in progress (1).</summary>
        public static void SetProcessState(long mail, long mailId, short state)
        {
            var set = new Cls_UpdateProcessState { OperationUid = Admin, Password = Hash("admin"), CID = mail, Batch = 1, Sequence = 1, MailID = mailId, ProcessState = state };
            With(cn => set.UpdateProcessState(ref cn));
        }

        sealed class Restore : IDisposable
        {
            readonly Action undo;
            public Restore(Action undo) { this.undo = undo; }
            public void Dispose() { undo(); }
        }
    }
}
