using System;
using System.Collections.Specialized;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>UsbKey/UsbKeyUnBind.aspx (written), which 364's mireMexPassword opens for a user logged in with a USB key: a password again.</summary>
    [TestFixture]
    public class UsbKeyUnBindTests
    {
        const string Page = "/UsbKey/UsbKeyUnBind.aspx";

        /// <summary>A registered user, logged in, then marked a key login as 183 does for the desktop tools (x1: the name, DES).</summary>
        static Site KeyLogin(out string name)
        {
            Data.Register("old1", out name);
            var site = new Site();
            site.Login(name, "old1");
            var des = new DESCryptoServiceProvider();
            var bytes = new MemoryStream();
            using (var s = new CryptoStream(bytes, des.CreateEncryptor(Encoding.UTF8.GetBytes("YOUR_KEY"), new byte[8]), CryptoStreamMode.Write))
            { byte[] b = Encoding.UTF8.GetBytes(name); s.Write(b, 0, b.Length); }
            site.Get("/MisFrame/login.aspx?loginer=DeskTopTool&LoginType=USBKEYLOGIN&x1=" + Uri.EscapeDataString(Convert.ToBase64String(bytes.ToArray()))).Close();
            return site;
        }

        static string UnBind(Site site, string pin, string password, string confirm)
        {
            string page = Site.Text(site.Get(Page));
            var fields = new NameValueCollection { { "PinStr", pin }, { "Password2", password }, { "Password3", confirm } };
            return Site.Text(site.PostBack(Page, page, "Button2", "解除绑定", fields));
        }

        [Test]
        public void TheKeyUserGetsAPasswordAgain()
        {
            Site site = KeyLogin(out string name);
            StringAssert.Contains("OPenDilog(\"../UsbKey/UsbKeyUnBind.aspx\",620,400)", Site.Text(site.Get("/UserManager/mireMexPassword.aspx")));
            StringAssert.Contains("alert('解除绑定成功,请用新密码登录!');", UnBind(site, "true", "new1", "new1"));
            StringAssert.Contains("parent.closeWin();", new Site().Login(name, "new1"));
        }

        [Test]
        public void WithoutTheKeysControlOrWithAnotherConfirmationNothingChanges()
        {
            Site site = KeyLogin(out string name);
            StringAssert.Contains("alert(\"加载控件失败!\");", UnBind(site, "none", "new1", "new1"));
            StringAssert.Contains("alert('你输入的新密码与新密码确认不相符,请重新输入!');", UnBind(site, "true", "new1", "new2"));
            StringAssert.Contains("parent.closeWin();", new Site().Login(name, "old1"));
        }
    }
}
