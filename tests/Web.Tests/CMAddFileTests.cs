using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>143 Client_Management/CMAddFile.aspx?ID=, a file added under a client, here as text.</summary>
    [TestFixture]
    public class CMAddFileTests
    {
        [Test]
        public void AddsATextFile()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long client = Convert.ToInt64(Data.AddCategory(0, "己公司", "mireMexCM").Rows[0]["ID"]);
            string path = "/Client_Management/CMAddFile.aspx?ID=" + client;
            string page = Site.Text(site.Get(path));
            var fields = new NameValueCollection { { "Subject", "会谈纪要" }, { "Type", "0" }, { "TxtBox", "纪要" }, { "Author", "王五" }, { "FileDate", "2026-12-01" }, { "MjID", "0" }, { "Emy", "一般" } };
            StringAssert.Contains("window.returnValue='" + client + "'", Site.Text(site.PostBack(path, page, "__EVENTTARGET", "ImageButton1", fields)));
            StringAssert.Contains("会谈纪要", Site.Text(site.Get("/Client_Management/CMFileList.aspx?CID=" + client)));
        }
    }
}
