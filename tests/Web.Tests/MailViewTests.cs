using System;
using System.Collections.Specialized;
using System.Linq;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 193 ProcessMail/mailview.aspx, which the desktop's pending mails (258) and the mail start open as
    /// ProcessMail/MailView_new.aspx?CID=&amp;BatChID=&amp;MailID=&amp;Sequence=: a step of a process mail, handled when it is in progress.
    /// </summary>
    [TestFixture]
    public class MailViewTests
    {
        static string Path(long mail, long mailId) { return "/ProcessMail/MailView_new.aspx?CID=" + mail + "&BatChID=1&MailID=" + mailId + "&Sequence=1"; }

        [Test]
        public void TheWritersStepIsSubmittedWithItsUrgency()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "请审批");
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "提交").Rows[0]["MailID"]);
            Data.SetProcessState(mail, mailId, 1);
            Data.AddMailAttach(mail, "正文", System.Text.Encoding.UTF8.GetBytes("正文"));
            string page = Site.Text(site.Get(Path(mail, mailId)));
            StringAssert.Contains("src=\"MailExt.aspx?Cid=" + mail + "&amp;BatChID=1&amp;Sequence=1&amp;MailId=" + mailId + "\"", page);
            string answer = Site.Text(site.PostBack(Path(mail, mailId), page, "__EVENTTARGET", "SubMit",
                new NameValueCollection { { "__EVENTARGUMENT", "Click" }, { "EditControl1$content", "%E5%90%8C%E6%84%8F" }, { "MailEmy", "急件" } }));
            StringAssert.EndsWith("window.close();</script>", answer);
            StringAssert.DoesNotContain("id=\"MailEmy\"", Site.Text(site.Get(Path(mail, mailId))), "the urgency is asked once");
            StringAssert.Contains("<span id=\"MailEmy\">急件</span>", Site.Text(site.Get("/ProcessMail/MailExt.aspx?Cid=" + mail + "&BatChID=1&Sequence=1&MailId=" + mailId)));
        }

        [Test]
        public void AMailOfThreeStepsGoesFromReceiverToReceiverToItsEnd()
        {
            var writer = new Site();
            writer.LoginAsAdmin();
            int firstUid = Data.Register("pw", out string first), secondUid = Data.Register("pw", out string second);
            long file = Data.AddFile(0, "三步" + first);
            // The file's mail started (320: the writer's 提交 in progress), then 196's two steps, 审核 and 批示.
            string start = Site.Follow("/ProcessMail/MailStart.aspx", writer.Get("/ProcessMail/MailStart.aspx?type=NewMail&CID=" + file));
            string batch = Regex.Match(start, "BatChID=(\\d+)").Groups[1].Value;
            writer.Ajax("ProcessMail_Process_Add,Web", "AddProcess", "[" + file + "," + batch + ",2,1,10,\"审核\",\"用户" + first + "\",\"3\",0,\"\",\"\",0]");
            writer.Ajax("ProcessMail_Process_Add,Web", "AddProcess", "[" + file + "," + batch + ",3,1,10,\"批示\",\"用户" + second + "\",\"3\",0,\"\",\"\",0]");
            Answer(writer, start, "请审核");
            Assert.IsFalse(Answer(writer, start, "再次提交"), "a step answered is finished");
            using (Data.SysPara("MisMailBox", "1"))
            {
                var users = new[] { new Site(), new Site() };
                StringAssert.Contains("parent.closeWin();", users[0].Login(first, "pw"));
                StringAssert.Contains("parent.closeWin();", users[1].Login(second, "pw"));
                // Each receiver's desktop lists his step once the one before is answered; he answers it from there.
                StringAssert.DoesNotContain("批示:", Desktop(users[1], secondUid));
                Answer(users[0], Pending(Desktop(users[0], firstUid), "审核"), "审核通过");
                StringAssert.DoesNotContain("审核:", Desktop(users[0], firstUid));
                Answer(users[1], Pending(Desktop(users[1], secondUid), "批示"), "同意");
            }
            string report = Site.Text(writer.Get("/ProcessMail/PrintMode/MailViewRpt2.aspx?CID=" + file + "&BID=" + batch));
            StringAssert.DoesNotContain("未办理", report);
            foreach (string answer in new[] { "请审核", "审核通过", "同意" }) StringAssert.Contains("<p>" + answer + "</p>", report);
        }

        [Test]
        public void TheReceiversOfAStepAllAnswerUnlessOneIsEnough()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "会签");
            string start = Site.Follow("/ProcessMail/MailStart.aspx", site.Get("/ProcessMail/MailStart.aspx?type=NewMail&CID=" + file));
            short batch = short.Parse(Regex.Match(start, "BatChID=(\\d+)").Groups[1].Value);
            // 同一步骤: step 2 to two receivers, both to answer (10); step 3 to two, one answer enough (11); step 4.
            foreach (string step in new[] { "2,1,10,\"会签\"", "2,1,10,\"会签\"", "3,1,11,\"审核\"", "3,1,11,\"审核\"", "4,1,10,\"批示\"" })
                site.Ajax("ProcessMail_Process_Add,Web", "AddProcess", "[" + file + "," + batch + "," + step + ",\"系统管理员\",\"3\",0,\"\",\"\",0]");
            Answer(site, start, "请会签");
            var steps = Data.Steps(file, batch);
            Answer(site, View(steps.Rows[1]), "同意");
            Assert.AreEqual("2,2,1,0,0,0", States(file, batch));
            Answer(site, View(steps.Rows[2]), "同意");
            Assert.AreEqual("2,2,2,1,1,0", States(file, batch));
            Answer(site, View(steps.Rows[4]), "同意");
            Assert.AreEqual("2,2,2,2,2,1", States(file, batch));
        }

        static string States(long file, short batch) { return string.Join(",", Data.Steps(file, batch).Select().Select(r => r["ProcessState"].ToString())); }

        static string View(System.Data.DataRow step) { return Path(Convert.ToInt64(step["CID"]), Convert.ToInt64(step["MailID"])).Replace("BatChID=1", "BatChID=" + step["Batch"]).Replace("Sequence=1", "Sequence=" + step["Sequence"]); }

        /// <summary>The desktop (258) of a user logged in on <paramref name="site"/>: his info box's page, which the main frame opens.</summary>
        static string Desktop(Site site, int uid) { return Site.Text(site.Get("/MisFrame/personal_In.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=" + Data.BoxOf(uid, "pw"))); }

        /// <summary>The address of the desktop's pending step of that process.</summary>
        static string Pending(string desktop, string process)
        {
            var link = Regex.Match(desktop, process + ":<a href='../ProcessMail/(MailView_new.aspx[^']*)'");
            Assert.IsTrue(link.Success, desktop);
            return "/ProcessMail/" + link.Groups[1].Value;
        }

        /// <summary>The step answered as its 提交 sends it (the editor's HTML); false when the page offers no 提交.</summary>
        static bool Answer(Site site, string path, string answer)
        {
            string page = Site.Text(site.Get(path)), html = "<p>" + answer + "</p>";
            if (!page.Contains("id=\"SubMit\"")) return false;
            StringAssert.EndsWith("window.close();</script>", Site.Text(site.PostBack(path, page, "__EVENTTARGET", "SubMit",
                new NameValueCollection { { "__EVENTARGUMENT", "Click" }, { "EditControl1$content", Uri.EscapeDataString(html) }, { "HTML", html } })));
            return true;
        }

        [Test]
        public void AStepNotInProgressIsOnlyShown()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "请审批");
            long mailId = Convert.ToInt64(Data.AddMailTo(mail, Data.Admin, "审批").Rows[0]["MailID"]);
            string page = Site.Text(site.Get(Path(mail, mailId)));
            StringAssert.Contains("收件人，审批</span>", page);
            StringAssert.DoesNotContain("id=\"SubMit\"", page);
        }
    }
}
