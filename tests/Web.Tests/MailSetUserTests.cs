using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 311 ProcessMail/InterNetMail/MailSetUser.aspx, where the mail pages send a user without settings: his POP3 and
    /// SMTP servers, address, login and password kept in MailXML/UserConfig.XML, then on to his mailbox.
    /// </summary>
    [TestFixture]
    public class MailSetUserTests
    {
        /// <summary>Sets the administrator's mail account to the mail server stand-in, box <paramref name="name"/>.</summary>
        public static void SetAccount(Site site, string name)
        {
            const string Page = "/ProcessMail/InterNetMail/MailSetUser.aspx";
            var fields = new NameValueCollection { { "POPSer", "127.0.0.1" }, { "SMTPSer", "127.0.0.1" }, { "MailAdd", name + "@localhost" },
                { "MailUser", name }, { "MailPsw", "x" }, { "SelectM", "10" } };
            string to = Site.Follow(Page, site.PostBack(Page, Site.Text(site.Get(Page)), "SetMail", "确定", fields));
            Assert.AreEqual("/ProcessMail/InterNetMail/MailBox.aspx", to);
        }

        [Test]
        public void TheAccountIsKeptForTheNewMailPage()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "u" + Guid.NewGuid().ToString("N").Substring(0, 8);
            SetAccount(site, name);
            long box = Convert.ToInt64(Data.AddCategory(0, "发件箱" + name, "").Rows[0]["ID"]);
            using (Data.SysPara("gSend" + Data.Admin, box.ToString()))
                StringAssert.Contains("id=\"Mailto\"", Site.Text(site.Get("/ProcessMail/InterNetMail/NewMail.aspx")));
        }

        [Test]
        public void TheSettingsFileIsNotServed()
        {
            var site = new Site();
            site.LoginAsAdmin();
            SetAccount(site, "u" + Guid.NewGuid().ToString("N").Substring(0, 8));
            using (var r = site.Get("/MailXML/UserConfig.XML")) Assert.AreEqual(403, (int)r.StatusCode);
        }
    }
}
