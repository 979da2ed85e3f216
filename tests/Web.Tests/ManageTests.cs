using System.Data.SqlClient;
using System.IO;
using System.Net;
using System.Text;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>041 MisFrame/manage.aspx, the main frame, and 268 MisFrame/RightPage.aspx, its right frame's router.</summary>
    [TestFixture]
    public class ManageTests
    {
        const string Page = "/MisFrame/manage.aspx";
        const string Right = "src=\"RightPage.aspx?SV=127.0.0.1%2c1433&amp;DB=quatatix&amp;Id=-1\"";

        static Site LoggedIn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            return site;
        }

        [Test]
        public void AfterTheLoginShowsTheTopFrameAndTheMainFrameset()
        {
            HttpWebResponse r = LoggedIn().Get(Page);
            Assert.AreEqual(HttpStatusCode.OK, r.StatusCode);
            string page = Site.Text(r);
            StringAssert.IsMatch("<frame id=\"htop\"[^>]* src=\"Top.aspx\">", page);
            StringAssert.Contains("<frameset id=\"main\"", page);
            StringAssert.Contains(Right, page);
        }

        [Test]
        public void WithoutALoginShowsTheSessionExpiredMessage()
        {
            // The USB-key login sends the user to ../Misframe/manage.aspx, the others to manage.aspx beside them.
            foreach (string path in new[] { Page, "/Misframe/manage.aspx" })
                StringAssert.Contains("<div id=\"meg\">会话过期</div>", Site.Text(new Site().Get(path)), path);
        }

        [Test]
        public void FromTheDesktopToolTheTopFrameIsToldSo()
        {
            StringAssert.IsMatch("<frame id=\"htop\"[^>]* src=\"Top.aspx\\?LoginType=DesktopTool\">", Site.Text(LoggedIn().Get(Page + "?LoginType=DesktopTool")));
        }

        [Test]
        public void WithoutTheMainFramesetTheRightFrameOpensTheChosenHomePage()
        {
            var site = LoggedIn();
            try
            {
                SetSysPara("MisAllCtrl", "0");
                SetSysPara("MisInfoBox", "0");
                SetSysPara("MisMailBox", "1");
                string page = Site.Text(site.Get(Page));
                StringAssert.DoesNotContain("<frameset id=\"main\"", page);
                StringAssert.DoesNotContain(Right, page);
                StringAssert.Contains("<Frame id=\"right\"", page);
                StringAssert.Contains("src=\"../ProcessMail/MailBox.aspx?SV=127.0.0.1,1433&amp;DB=quatatix&amp;CkId=1\"", page);
            }
            finally
            {
                SetSysPara("MisAllCtrl", "1");
                SetSysPara("MisMailBox", "0");
            }
        }

        [Test]
        public void TheLoginLogGetsThePurposeOnceAndTheEffectAtTheEnd()
        {
            var site = LoggedIn();
            Site.Text(site.Get(Page));
            long before = Scalar<long>("select count(*) from LoginLog where UID = 10001 and LPurpose = 9");
            Assert.AreEqual("{\"value\":false,\"error\":null}", Ajax(site, "LoginIn_gLPETotal"));
            Assert.AreEqual("{\"value\":false,\"error\":null}", Ajax(site, "LoginIn_gLPETotal"));
            Assert.AreEqual(before + 1, Scalar<long>("select count(*) from LoginLog where UID = 10001 and LPurpose = 9"));
            long lid = Scalar<long>("select max(LID) from LoginLog where UID = 10001 and LPurpose = 9");
            Assert.AreEqual("{\"value\":false,\"error\":null}", Ajax(site, "LoginOut_gLPETotal"));
            Assert.AreEqual(4, Scalar<long>("select LEffect from LoginLog where LID = " + lid));
        }

        [Test]
        public void TheRightPageSendsACategoryToItsFileList()
        {
            using (HttpWebResponse r = new Site().Get("/MisFrame/RightPage.aspx?SV=127.0.0.1,1433&DB=quatatix&Id=5"))
            {
                Assert.AreEqual(HttpStatusCode.Found, r.StatusCode);
                Assert.AreEqual(Site.Dir + "/File/Filelist.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=5", r.Headers["Location"]);
            }
        }

        /// <summary>Calls an Ajax method of the main frame as its client script does, in the site's session.</summary>
        static string Ajax(Site site, string method) => site.Ajax("MisFrame_Manage,WebCs", method, "[]");

        static SqlConnection Open()
        {
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            return cn;
        }

        static void SetSysPara(string name, string value)
        {
            using (SqlConnection cn = Open())
            {
                var cmd = new SqlCommand("update SysPara set SysValue = @Value where SysPara = @Name", cn);
                cmd.Parameters.AddWithValue("@Value", value);
                cmd.Parameters.AddWithValue("@Name", name);
                cmd.ExecuteNonQuery();
            }
        }

        static T Scalar<T>(string sql)
        {
            using (SqlConnection cn = Open()) return (T)System.Convert.ChangeType(new SqlCommand(sql, cn).ExecuteScalar(), typeof(T));
        }
    }
}
