using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>350 File/xmlhttp2.aspx?sType=: an entry's right for the user (131's openfile asks it), a suffix's window, an entry's map link.</summary>
    [TestFixture]
    public class Xmlhttp2Tests
    {
        [Test]
        public void GivesTheRightOnAFileThatTheFileListAsksBeforeOpeningIt()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "权" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]);
            long file = Data.AddFile(folder, "报告");
            var admin = new Site();
            admin.LoginAsAdmin();
            string list = Site.Text(admin.Get("/FileList/FileList.aspx?CID=" + folder));
            string ask = Regex.Match(list, "x.open\\(\"GET\", \"../File/(xmlhttp2.aspx\\?sType=ReadFile&cid=)\"").Groups[1].Value;
            Assert.AreEqual("2", Site.Text(admin.Get("/File/" + ask + file + "%7C0")));
            int uid = Data.Register("pw", out string name);
            var user = new Site();
            StringAssert.Contains("parent.closeWin();", user.Login(name, "pw"));
            Assert.AreEqual("0", Site.Text(user.Get("/File/" + ask + file + "%7C0")));
        }

        [Test]
        public void ASuffixChoosesTheWindowAndAnIdWithASequenceHasNoMapLink()
        {
            var site = new Site();
            site.LoginAsAdmin();
            Assert.AreEqual("_blank", Site.Text(site.Get("/File/xmlhttp2.aspx?sType=ReadSuf&Suf=.png")));
            Assert.AreEqual("_self", Site.Text(site.Get("/File/xmlhttp2.aspx?sType=ReadSuf&Suf=.txt")));
            Assert.AreEqual("", Site.Text(site.Get("/File/xmlhttp2.aspx?sType=ReadGeogId&cid=12%7C3")));
        }
    }
}
