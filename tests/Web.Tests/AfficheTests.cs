using System;
using System.Collections.Specialized;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 106 File/3Hmisaffiche.aspx, 发布公告 of the desktop's notices (258): a notice posted into the folder the system
    /// parameter gAID names, its attachment as the file's content, else its text as an .htm body.
    /// </summary>
    [TestFixture]
    public class AfficheTests
    {
        [Test]
        public void PostsTwoNoticesThatTheDesktopShows()
        {
            var site = new Site();
            site.LoginAsAdmin();
            Data.AddCategory(0, "admin", "mireMexUser,admin"); // his info box, which the desktop needs (none yet: made)
            long box = Convert.ToInt64(Data.AddCategory(0, "公告箱", "").Rows[0]["ID"]);
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            using (Data.SysPara("gAID", box.ToString()))
            using (Data.SysPara("MisAllCtrl", "0"))
            using (Data.SysPara("MisInfoBox", "1"))
            using (Data.SysPara("MisMailBox", "0"))
            {
                // The main frame's desktop (258), whose notices' 发布公告 opens the dialog.
                string desktop = Desktop(site);
                StringAssert.Contains("showModalDialog('../File/3Hmisaffiche.aspx', window", Site.Text(site.Get(desktop)));
                StringAssert.Contains("window.close();", Post(site, "通知" + name, "", "notice.txt", Encoding.UTF8.GetBytes("附件")));
                StringAssert.Contains("window.close();", Post(site, "会议" + name, "下午三点开会", "", new byte[0]));
                string notices = Site.Text(site.Get(desktop));
                StringAssert.Contains("通知" + name, notices);
                StringAssert.Contains("会议" + name, notices);
                string notice = Regex.Match(notices, "CID=(\\d+)' target='_blank' title='通知" + name + "'").Groups[1].Value;
                Assert.AreEqual("附件", Site.Text(site.Get("/File/Download.aspx?CID=" + notice + "&Sequence=0")));
                StringAssert.EndsWith("通知" + name + ".txt", ExchangeZWTests.FileName(site, long.Parse(notice)));
            }
        }

        [Test]
        public void TheTreesMenuMakesAFolderTheNoticeBoxThatTheDesktopLists()
        {
            var site = new Site();
            site.LoginAsAdmin();
            Data.AddCategory(0, "admin", "mireMexUser,admin");
            string name = Guid.NewGuid().ToString("N").Substring(0, 6);
            long box = Convert.ToInt64(Data.AddCategory(0, "公告" + name, "").Rows[0]["ID"]);
            Data.AddFile(box, "通知" + name);
            using (Data.SysPara("gAID", ""))
            using (Data.SysPara("MisAllCtrl", "0"))
            using (Data.SysPara("MisInfoBox", "1"))
            using (Data.SysPara("MisMailBox", "0"))
            {
                // The node's menu offers item 38, whose click the tree turns into setState's call of 067's setstate.aspx.
                string menu = Site.Text(site.Post("/MisFrame/rightmenu.aspx", new NameValueCollection { { "sv", "127.0.0.1,1433" }, { "db", "quatatix" }, { "cid", box.ToString() }, { "mpara", "DB,1" }, { "istv", "true" } }));
                StringAssert.IsMatch("mId=\"m38\" mText=\"[^\"]+\" mEnable=\"1\" mVisible=\"1\"", menu);
                string tree = Site.Text(site.Get("/MisFrame/tree.aspx"));
                StringAssert.Contains("if (no == 38 && confirm(\"设为公告箱?\")) setState(sv, db, id, 38);", tree);
                string url = Regex.Match(tree, "x.open\\(\"GET\", \"([^\"]+setstate.aspx)\\?").Groups[1].Value;
                Site.Text(site.Get("/MisFrame/" + url + "?SV=127.0.0.1%2c1433&DB=quatatix&CID=" + box + "&STATE=38"));
                StringAssert.Contains("title='通知" + name + "'", Site.Text(site.Get(Desktop(site))));
            }
        }

        [Test]
        public void WithoutABulletinBoxItAsksForOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("gAID", ""))
                StringAssert.Contains("alert('请先设置公告箱')", Site.Text(site.Get("/File/3Hmisaffiche.aspx")));
        }

        /// <summary>The address of the desktop that the main frame opens in its right frame.</summary>
        static string Desktop(Site site)
        {
            return "/MisFrame/" + HttpUtility.HtmlDecode(Regex.Match(Site.Text(site.Get("/MisFrame/manage.aspx")), "src=\"(personal_In\\.aspx\\?[^\"]*)\"").Groups[1].Value);
        }

        /// <summary>The dialog's form as 发布 sends it: the fields, the text in TxtBox (setTextValue), the attachment if any.</summary>
        static string Post(Site site, string subject, string text, string fileName, byte[] file)
        {
            string page = Site.Text(site.Get("/File/3Hmisaffiche.aspx"));
            var fields = new NameValueCollection { { "__EVENTTARGET", "SubMit" }, { "Subject", subject }, { "TxtBox", text }, { "Author", "admin" }, { "Tag", "" },
                { "FileDate", DateTime.Now.ToShortDateString() }, { "Description", "" } };
            foreach (string select in new[] { "MJID", "Emy" })
                fields[select] = Regex.Match(page, "<select name=\"" + select + "\"[\\s\\S]*?<option selected=\"selected\" value=\"([^\"]*)\"").Groups[1].Value;
            return Site.Text(site.PostFile("/File/3Hmisaffiche.aspx", page, "UPDataFile", fileName, file, fields));
        }
    }
}
