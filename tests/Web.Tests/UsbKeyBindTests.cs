using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>111 UsbKey/UsbKeyBind.aspx: a USB key bound to the account; the key's browser control is not there, so no key is found.</summary>
    [TestFixture]
    public class UsbKeyBindTests
    {
        const string Page = "/UsbKey/UsbKeyBind.aspx";

        [Test]
        public void WithoutTheKeysControlNothingIsBound()
        {
            var site = new Site();
            string page = Site.Text(site.Get(Page));
            StringAssert.Contains("ChPin(); __doPostBack(", page);
            string answer = Site.Text(site.PostBack(Page, page, "Button2", "绑定", new NameValueCollection { { "Text1", "admin" }, { "Text4", "admin" }, { "PinStr", "none" } }));
            StringAssert.Contains("alert(\"加载控件失败!\");", answer);
            StringAssert.Contains("parent.closeWin();", new Site().Login("admin", "admin"));
        }
    }
}
