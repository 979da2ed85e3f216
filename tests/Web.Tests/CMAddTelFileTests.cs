using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>087 Client_Management/CMADDTelFile.aspx?ID=&amp;PID=, a phone call logged as an .htm file of the client, its caller and number taken from the client.</summary>
    [TestFixture]
    public class CMAddTelFileTests
    {
        [Test]
        public void LogsACallUnderTheClient()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long client = Convert.ToInt64(Data.AddCategory(0, "庚公司", "mireMexCM").Rows[0]["ID"]);
            string path = "/Client_Management/CMADDTelFile.aspx?ID=" + client + "&PID=" + client;
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("value=\"庚公司\"", page);
            string answer = Site.Text(site.PostBack(path, page, "__EVENTTARGET", "ImageButton1", new NameValueCollection { { "Subject", "来电咨询" }, { "content", "询价" } }));
            long file = Convert.ToInt64(Regex.Match(answer, "returnValue='(\\d+)'").Groups[1].Value);
            Assert.AreEqual("来电咨询", Data.Entry(file)["Subject"]);
            Assert.AreEqual(client, Convert.ToInt64(Data.Entry(file)["PID"]));
        }

        [Test]
        public void ACallWhosePictureWasNotUploadedIsStillLogged()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long client = Convert.ToInt64(Data.AddCategory(0, "辛公司", "mireMexCM").Rows[0]["ID"]);
            string path = "/Client_Management/CMADDTelFile.aspx?ID=" + client + "&PID=" + client;
            string page = Site.Text(site.Get(path));
            string content = Uri.EscapeDataString("询价<img src=\"file://localhost/C:\\图.jpg\">");
            string answer = Site.Text(site.PostBack(path, page, "__EVENTTARGET", "ImageButton1", new NameValueCollection { { "Subject", "来电附图" }, { "EditControl1$content", content } }));
            long file = Convert.ToInt64(Regex.Match(answer, "returnValue='(\\d+)'").Groups[1].Value);
            Assert.AreEqual("来电附图", Data.Entry(file)["Subject"]);
        }

        [Test]
        public void TheCallerAndNumberTypedInAreTheOnesLogged()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long client = Convert.ToInt64(Data.AddCategory(0, "壬公司", "mireMexCM").Rows[0]["ID"]);
            string path = "/Client_Management/CMADDTelFile.aspx?ID=" + client + "&PID=" + client;
            string answer = Site.Text(site.PostBack(path, Site.Text(site.Get(path)), "__EVENTTARGET", "ImageButton1", new NameValueCollection { { "Subject", "来电改号" }, { "LDR", "李四" }, { "DH", "010-7654" } }));
            long file = Convert.ToInt64(Regex.Match(answer, "returnValue='(\\d+)'").Groups[1].Value);
            string fields = Site.Text(site.Get("/Property/Card_OF.aspx?CID=" + file));
            StringAssert.Contains("李四", fields);
            StringAssert.Contains("010-7654", fields);
        }
    }
}
