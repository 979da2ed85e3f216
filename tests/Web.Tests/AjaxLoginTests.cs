using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>003's myAjax.AjaxLogin, called as a page's client script calls it (ajax/myAjax.AjaxLogin,App.ashx).</summary>
    [TestFixture]
    public class AjaxLoginTests
    {
        [Test]
        public void TheRememberedLoginGivesBackTheNameOnly()
        {
            var site = new Site();
            StringAssert.Contains("\"value\":0", site.Ajax("myAjax.AjaxLogin,App", "CheckIn", "[\"admin\",\"admin\",true]"));
            string cookie = site.Ajax("myAjax.AjaxLogin,App", "GetCookie", "[]");
            StringAssert.Contains("\"UserName\":\"admin\"", cookie);
            StringAssert.DoesNotContain("Psw", cookie);
        }
    }
}
