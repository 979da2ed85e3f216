using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 321's 打印1 and 打印3: ProcessMail/PrintMode/MailViewRpt1.aspx?CID=&amp;BID=, a process mail's sheet (a row a receiver
    /// with his opinion), and MailViewRpt3.aspx, an HTML file's page before that sheet.
    /// </summary>
    [TestFixture]
    public class MailViewRptTests
    {
        /// <summary>
        /// The process mail of file <paramref name="file"/>, started (320 MailStart), a step 2 added (196's AddProcess) and step 1
        /// answered (193's 提交); gives its batch and step 2's MailID.
        /// </summary>
        internal static long[] Started(Site site, long file, string next, string answer)
        {
            string start = Site.Follow("/ProcessMail/MailStart.aspx", site.Get("/ProcessMail/MailStart.aspx?type=NewMail&CID=" + file));
            short batch = short.Parse(Regex.Match(start, "BatChID=(\\d+)").Groups[1].Value);
            site.Ajax("ProcessMail_Process_Add,Web", "AddProcess", "[" + file + "," + batch + ",2,1,10,\"" + next + "\",\"系统管理员\",\"3\",0,\"\",\"\",0]");
            string html = "<p>" + answer + "</p>";
            Site.Text(site.PostBack(start, Site.Text(site.Get(start)), "__EVENTTARGET", "SubMit",
                new NameValueCollection { { "__EVENTARGUMENT", "Click" }, { "EditControl1$content", Uri.EscapeDataString(html) }, { "HTML", html } }));
            return new[] { batch, Convert.ToInt64(Data.Steps(file, batch).Rows[1]["MailID"]) };
        }

        [Test]
        public void PrintModeOneListsEachReceiverWithHisOpinion()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "打印一");
            long[] mail = Started(site, file, "审核", "请审核");
            string sheet = Site.Text(site.Get("/ProcessMail/PrintMode/MailViewRpt1.aspx?&CID=" + file + "&BID=" + mail[0]));
            StringAssert.Contains("打印一", sheet);
            StringAssert.Contains("<td>提交</td><td>系统管理员</td><td>" + DateTime.Today.ToShortDateString() + "</td><td><p>请审核</p></td>", sheet);
            StringAssert.Contains("<td>2</td><td>审核</td><td>系统管理员</td><td></td><td>未办理</td>", sheet);
        }

        [Test]
        public void PrintModeThreePutsTheHtmlFileFirst()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = HtmlNewFileTests.Write(site, Convert.ToInt64(Data.AddCategory(0, "网页", "").Rows[0]["ID"]), "打印三", "<p>网页正文</p>");
            long[] mail = Started(site, file, "批示", "请批示");
            string sheet = Site.Text(site.Get("/ProcessMail/PrintMode/MailViewRpt3.aspx?CID=" + file + "&BID=" + mail[0]));
            StringAssert.IsMatch("<p>网页正文</p>(.|\\n)*<p>请批示</p>", sheet);
        }
    }
}
