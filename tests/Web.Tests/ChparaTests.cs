using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>274 chpara.aspx: the logged-in user sets his password-recovery question and answer.</summary>
    [TestFixture]
    public class ChparaTests
    {
        const string Page = "/chpara.aspx";

        static string Set(Site site, string password, string question, string answer)
        {
            string page = Site.Text(site.Get(Page));
            return Site.Text(site.PostBack(Page, page, "Button1", "确定", new NameValueCollection { { "YPSW", password }, { "NParaQ", question }, { "NparaA", answer } }));
        }

        [Test]
        public void TheQuestionIsSetWithTheLoginPassword()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("alert('密保问题更新成功');", Set(site, "admin", "我的出生地是?", "北京"));
        }

        [Test]
        public void AWrongPasswordOrNoAnswerIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("alert('输入信息不合法');", Set(site, "wrong", "我的出生地是?", "北京"));
            StringAssert.Contains("alert('输入信息不合法');", Set(site, "admin", "我的出生地是?", ""));
        }
    }
}
