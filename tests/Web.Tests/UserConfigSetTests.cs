using System;
using System.Collections.Specialized;
using System.Net;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>269 MisFrame/UserConfigSet.aspx: the user's display settings, the archive sort and search range, the system's modules.</summary>
    [TestFixture]
    public class UserConfigSetTests
    {
        const string Page = "/MisFrame/UserConfigSet.aspx";

        static Site Admin() { var site = new Site(); site.LoginAsAdmin(); return site; }

        static string Tab(Site site, int index)
        {
            string page = Site.Text(site.Get(Page));
            return Site.Text(site.PostBack(Page, page, "pageindex", index.ToString()));
        }

        [Test]
        public void TheSortAndSearchRangeAreKept()
        {
            var site = Admin();
            string page = Site.Text(site.Get(Page));
            StringAssert.Contains("window.close();", Site.Text(site.PostBack(Page, page, "__EVENTTARGET", "Button1", new NameValueCollection {
                { "Manager", "True" }, { "Pic", "True" }, { "Line", "True" }, { "MisBar", "True" }, { "Open", "True" }, { "FileMax", "20" }, { "FileMix", "10" },
                { "CategoryManagerWidth", "200" }, { "RadioButtonList3", "Sub" }, { "RadioButtonList4", "True" }, { "SearchIntervalType", "1" }, { "SearchIntervalValue", "3" } })));
            page = Site.Text(site.Get(Page));
            StringAssert.IsMatch("value=\"Sub\" checked=\"checked\"", page);
            StringAssert.IsMatch("id=\"SearchIntervalValue\"[^>]*value=\"3\"", page);
            StringAssert.Contains("<option selected=\"selected\" value=\"1\">", page);
        }

        [Test]
        public void TheModulesTickedAreSet()
        {
            // The page writes all nine module parameters: each is given back its value afterwards.
            var undo = new System.Collections.Generic.List<System.IDisposable>();
            foreach (string name in new[] { "MisAllCtrl", "MisInfoBox", "MisMailBox", "MisForum", "MisCheckWork", "MisClientManage", "MisInfoSearch", "MisArcEdit", "MisCommune" })
                undo.Add(Data.SysPara(name, name == "MisAllCtrl" ? "1" : "0"));
            try
            {
                var site = Admin();
                string page = Tab(site, 1);
                StringAssert.Contains("dialogArguments.location.reload();", Site.Text(site.PostBack(Page, page, "__EVENTTARGET", "LinkButton5",
                    new NameValueCollection { { "CheckBoxList1$0", "任务工作表" }, { "CheckBoxList1$6", "信息检索" } })));
                // 信息检索 (MisInfoSearch) ticked: the top bar shows its link.
                StringAssert.DoesNotMatch("id=\"InfoSearch\"[^>]*display:none", Site.Text(site.Get("/MisFrame/Top.aspx")));
            }
            finally { undo.ForEach(u => u.Dispose()); }
        }

        /// <summary>
        /// 更新启动 turns the top frame's keep-alive (RefreshAble of MisFrame/web.config, which 072 reads) on, then off. The
        /// changed web.config restarts the site, which ends its sessions: a new login's top frame shows the setting.
        /// </summary>
        [Test]
        public void UpdateStartTurnsTheTopFramesKeepAliveOnAndOff()
        {
            foreach (bool on in new[] { true, false })
            {
                var site = Admin();
                site.PostBack(Page, Tab(site, 1), "__EVENTTARGET", "LinkButton1").Close();
                // Until the site restarts the session still greets its user.
                for (DateTime end = DateTime.Now.AddMinutes(1); Greets(site);)
                    Assert.That(DateTime.Now, Is.LessThan(end), "the site did not restart");
                Assert.AreEqual(on, Site.Text(Admin().Get("/MisFrame/Top.aspx")).Contains("_postRefresh"));
            }
        }

        /// <summary>Whether the top frame greets the session's administrator, as it does too when the restart cuts the request off (3 s).</summary>
        static bool Greets(Site site)
        {
            var request = (HttpWebRequest)WebRequest.Create(Site.Root + "/MisFrame/Top.aspx");
            request.CookieContainer = new CookieContainer();
            request.CookieContainer.Add(new Uri(Site.Root), new Cookie("ASP.NET_SessionId", site.Cookie("ASP.NET_SessionId"), "/"));
            request.Timeout = 3000;
            try { return Site.Text((HttpWebResponse)request.GetResponse()).Contains("系统管理员,您好"); }
            catch (WebException) { return true; }
        }

        [Test]
        public void AFileServerWithoutAPathIsRefused()
        {
            var site = Admin();
            string page = Tab(site, 1);
            StringAssert.Contains("alert('输入路径不能空!')", Site.Text(site.PostBack(Page, page, "__EVENTTARGET", "LbFileInfo",
                new NameValueCollection { { "CkFileInfo", "on" }, { "sysFilePath", "" } })));
        }

        [Test]
        public void AUserSeesNoSystemTab()
        {
            Data.Register("pw", out string name);
            var site = new Site();
            site.Login(name, "pw");
            string page = Site.Text(site.Get(Page));
            StringAssert.Contains("id=\"td0\"", page);
            StringAssert.DoesNotContain("id=\"td1\"", page);
        }
    }
}
