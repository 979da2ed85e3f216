using System.Data.SqlClient;
using System.Net;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>072 MisFrame/Top.aspx, the main frame's top bar: greeting, module menu, date, exit.</summary>
    [TestFixture]
    public class TopTests
    {
        const string Page = "/MisFrame/Top.aspx";

        static string Top(string query = "")
        {
            var site = new Site();
            site.LoginAsAdmin();
            HttpWebResponse r = site.Get(Page + query);
            Assert.AreEqual(HttpStatusCode.OK, r.StatusCode);
            return Site.Text(r);
        }

        [Test]
        public void GreetsTheUserByNameUnderTheSystemsTitle()
        {
            string page = Top();
            StringAssert.Contains("<span id=\"SYS_NAME\">办公自动化系统</span>", page);
            StringAssert.Contains("id=\"UserCName\" type=\"button\" value=\"系统管理员,您好\"", page);
            StringAssert.IsMatch("<span id=\"_Date\">[^<]*星期[日一二三四五六]</span>", page);
            StringAssert.Contains("id=\"DB\" type=\"hidden\" value=\"quatatix\"", page);
        }

        [Test]
        public void TheModuleMenuFollowsTheSystemParameters()
        {
            try
            {
                SetSysPara("MisCommune", "1");
                SetSysPara("MisInfoSearch", "0");
                string page = Top();
                StringAssert.IsMatch("id=\"Commune\"[^>]*onClick=\"openCommune\\(\\);\"", page);
                StringAssert.IsMatch("id=\"InfoSearch\"[^>]*style=\"display:none;\"", page);

                SetSysPara("MisCommune", "0");
                SetSysPara("MisInfoSearch", "1");
                page = Top();
                StringAssert.DoesNotContain("id=\"Commune\"", page);
                StringAssert.IsMatch("id=\"InfoSearch\"[^>]*onClick=\"popWin\\(this\\);\"", page);
                StringAssert.DoesNotMatch("id=\"InfoSearch\"[^>]*display:none", page);
            }
            finally
            {
                SetSysPara("MisCommune", "0");
                SetSysPara("MisInfoSearch", "0");
            }
        }

        [Test]
        public void ExitGoesBackToTheLoginButNotFromTheDesktopTool()
        {
            StringAssert.Contains("id=\"_Exit\" onclick=\"top.location.href=&quot;../MisFrame/login.aspx?lgt=EE&quot;\"", Top());
            StringAssert.DoesNotContain("id=\"_Exit\"", Top("?LoginType=DesktopTool"));
        }

        static void SetSysPara(string name, string value)
        {
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                var cmd = new SqlCommand("update SysPara set SysValue = @Value where SysPara = @Name", cn);
                cmd.Parameters.AddWithValue("@Value", value);
                cmd.Parameters.AddWithValue("@Name", name);
                cmd.ExecuteNonQuery();
            }
        }
    }
}
