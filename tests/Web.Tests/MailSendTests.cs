using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>196 ProcessMail/Mail_Send.aspx (ProcessMail_Process_Add), opened by 321's 添加流程/编辑流程, with 330's ProcessControl and 248's UserGTree.</summary>
    [TestFixture]
    public class MailSendTests
    {
        const string Type = "ProcessMail_Process_Add,Web";

        static string Value(string answer) => Regex.Match(answer, "\"value\":(-?\\d+)").Groups[1].Value;

        [Test]
        public void AddsAStepThenEditsAndRemovesItsReceiver()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "添加流程");
            // A mail started from the file (320), its step list's 添加流程 (321: Mail_Send.aspx?CID=&BatChID=&MailId=).
            string view = Site.Follow("/ProcessMail/MailStart.aspx", site.Get("/ProcessMail/MailStart.aspx?type=NewMail&CID=" + mail));
            var step = Regex.Match(view, @"BatChID=(\d+).*MailID=(\d+)", RegexOptions.IgnoreCase);
            string batch = step.Groups[1].Value, args = "?CID=" + mail + "&BatChID=" + batch + "&MailId=" + step.Groups[2].Value;
            string page = Site.Text(site.Get("/ProcessMail/Mail_Send.aspx" + args));
            StringAssert.Contains("ProcessControl1.SetValue('审核','审核文件内容')", page);
            StringAssert.Contains("UserGTree1.Click(this)", page);
            // The receivers found (GetUser) and the tree's top (GetGroup) offer the administrator.
            StringAssert.Contains("CName='系统管理员'", Regex.Unescape(site.Ajax(Type, "GetUser", "[" + mail + "," + batch + ",\"系统\"]")));
            StringAssert.Contains("系统管理员组", Regex.Unescape(site.Ajax("Control_UserTree_UserGTree,Web", "GetGroup", "[0,\"\"]")));

            // 确定添加: a new step after the last (GetSeq), as SetDb sends it.
            string last = Value(site.Ajax(Type, "GetSeq", "[" + mail + "," + batch + "]")), next = (int.Parse(last) + 1).ToString();
            Assert.AreEqual(next, Value(site.Ajax(Type, "AddProcess", "[" + mail + "," + batch + "," + next + ",1,10,\"审核\",\"系统管理员\",\"3\",0,\"\",\"请审核\",0]")));
            string edit = Site.Text(site.Get("/ProcessMail/Mail_Send.aspx" + args + "&Type=Ch&Sequence=" + next));
            var added = Regex.Match(edit, @"AddUserTo\('审核','系统管理员',0,'','请审核',3,1,0,(\d+)\);");
            Assert.IsTrue(added.Success, edit);
            StringAssert.Contains("流程修改确认", edit);
            site.Ajax(Type, "EditProcess", "[" + added.Groups[1].Value + ",1,11,\"签发\",\"系统管理员\",\"5\",0,\"\",\"\",0]");
            StringAssert.Contains("AddUserTo('签发','系统管理员',0,'','',5,1,0,", Site.Text(site.Get("/ProcessMail/Mail_Send.aspx" + args + "&Type=Ch&Sequence=" + next)));
            site.Ajax(Type, "DelMailTo", "[" + mail + "," + batch + "," + next + "," + added.Groups[1].Value + "]");
            Assert.AreEqual(last, Value(site.Ajax(Type, "GetSeq", "[" + mail + "," + batch + "]")));
        }

        [Test]
        public void AnEditedReceiverKeepsItsNewForwardingRight()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "转发权");
            string view = Site.Follow("/ProcessMail/MailStart.aspx", site.Get("/ProcessMail/MailStart.aspx?type=NewMail&CID=" + mail));
            var step = Regex.Match(view, @"BatChID=(\d+).*MailID=(\d+)", RegexOptions.IgnoreCase);
            string batch = step.Groups[1].Value, edit = "/ProcessMail/Mail_Send.aspx?CID=" + mail + "&BatChID=" + batch + "&MailId=" + step.Groups[2].Value + "&Type=Ch&Sequence=";
            string next = (int.Parse(Value(site.Ajax(Type, "GetSeq", "[" + mail + "," + batch + "]"))) + 1).ToString();
            site.Ajax(Type, "AddProcess", "[" + mail + "," + batch + "," + next + ",1,10,\"审核\",\"系统管理员\",\"3\",0,\"\",\"\",0]");
            string mailId = Regex.Match(Site.Text(site.Get(edit + next)), @"AddUserTo\('审核','系统管理员',0,'','',3,1,0,(\d+)\);").Groups[1].Value;
            site.Ajax(Type, "EditProcess", "[" + mailId + ",1,10,\"审核\",\"系统管理员\",\"3\",0,\"\",\"\",2]");
            StringAssert.Contains("AddUserTo('审核','系统管理员',0,'','',3,1,2," + mailId + ");", Site.Text(site.Get(edit + next)));
        }
    }
}
