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
                string desktop = "/MisFrame/" + HttpUtility.HtmlDecode(Regex.Match(Site.Text(site.Get("/MisFrame/manage.aspx")), "src=\"(personal_In\\.aspx\\?[^\"]*)\"").Groups[1].Value);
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
        public void WithoutABulletinBoxItAsksForOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("gAID", ""))
                StringAssert.Contains("alert('请先设置公告箱')", Site.Text(site.Get("/File/3Hmisaffiche.aspx")));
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
