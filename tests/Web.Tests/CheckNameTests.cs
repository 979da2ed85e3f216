using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>093 Web/ValmenixWeb/CheckName.aspx?Name=, whether a name is still free; 096 Web/ActionPage.aspx, ActionType=ZMhuodong, the event signup that takes one, and the requests it files as pages of its templates (web/ActionModel).</summary>
    [TestFixture]
    public class CheckNameTests
    {
        [Test]
        public void ANameSignedUpIsNoLongerFree()
        {
            using var settings = Settings(0);
            var site = new Site();
            foreach (string name in new[] { "名甲" + Environment.TickCount % 100000, "名乙" + Environment.TickCount % 100000 })
            {
                StringAssert.Contains("该名字可用！", Check(site, name));
                StringAssert.Contains("你的申请已提交！", SignUp(site, name));
                StringAssert.Contains("名字已经重复！", Check(site, name));
                StringAssert.Contains("提交名称已重复！", SignUp(site, name));
            }
        }

        [Test]
        public void AShortNameIsRefused()
        {
            StringAssert.Contains("名字太短啦！", Check(new Site(), "甲"));
        }

        [Test]
        public void TheSignupWantsTheRulesAccepted()
        {
            using var settings = Settings(0);
            StringAssert.Contains("参加本次活动必须接受全部活动规则与条款", Site.Text(new Site().Get("/Web/ActionPage.aspx?ActionType=ZMhuodong&textfield=" + Uri.EscapeDataString("名丙"))));
        }

        [Test]
        public void ASupportRequestBecomesAProcessMailInTheSupportFolder()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "技术支持箱", "").Rows[0]["ID"]);
            using var settings = Settings(folder);
            var form = new System.Collections.Specialized.NameValueCollection { { "ActionType", "OnlineSerice" }, { "textfield7", "王五" }, { "textarea", "无法登录" } };
            StringAssert.Contains("你的申请已提交！", Site.Text(new Site().Post("/Web/ActionPage.aspx", form)));
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("[技术支持]王五", Site.Text(site.Get("/File/Filelist.aspx?CID=" + folder)));
        }

        [Test]
        public void FeedbackIsFiledAsItsTemplateFilledIn()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "意见箱", "").Rows[0]["ID"]);
            using var settings = Settings(folder);
            var form = new System.Collections.Specialized.NameValueCollection {
                { "ActionType", "Jianyiandfankui" }, { "textfield", "张三" }, { "radio", "男" }, { "textfield2", "甲&乙公司" }, { "textfield3", "制造" },
                { "textfield4", "经理" }, { "textfield5", "010-1234" }, { "textfield6", "z@a.cn" }, { "textfield7", "北京路1号" }, { "textarea", "希望增加导出功能" } };
            StringAssert.Contains("你的申请已提交！", Site.Text(new Site().Post("/Web/ActionPage.aspx", form)));
            string filed = Filed(folder, "[意见反馈][IP:");
            foreach (string value in new[] { "<td>张三</td>", "<td>男</td>", "甲&amp;乙公司", "<td>制造</td>", "<td>经理</td>", "010-1234", "z@a.cn", "北京路1号", "希望增加导出功能" })
                StringAssert.Contains(value, filed);
            StringAssert.DoesNotContain("{", filed);
        }

        [Test]
        public void APurchaseIsFiledOnceItsFieldsAreThere()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "销售箱", "").Rows[0]["ID"]);
            using var settings = Settings(folder);
            var form = new System.Collections.Specialized.NameValueCollection {
                { "ActionType", "OnlineBuy" }, { "textfield", "王五" }, { "textfield2", "乙公司" }, { "select", "档案系统" }, { "textfield4", "" }, { "textfield5", "021-5678" } };
            StringAssert.Contains("请填写好相关信息！", Site.Text(new Site().Post("/Web/ActionPage.aspx", form)));
            form["textfield4"] = "3";
            form.Add("textarea", "请尽快发货");
            StringAssert.Contains("你的申请已提交！", Site.Text(new Site().Post("/Web/ActionPage.aspx", form)));
            string filed = Filed(folder, "[在线购买]档案系统（3套）[IP:");
            foreach (string value in new[] { "<td>王五</td>", "乙公司", "<td>档案系统</td>", "<td>3</td>", "021-5678", "请尽快发货" })
                StringAssert.Contains(value, filed);
        }

        /// <summary>As the administrator: the one entry of the folder (its subject starting so), as its page gives it (the .htm body, kept in GB2312).</summary>
        static string Filed(long folder, string subject)
        {
            var site = new Site();
            site.LoginAsAdmin();
            var entries = System.Text.RegularExpressions.Regex.Matches(Site.Text(site.Get("/File/Filelist.aspx?CID=" + folder)), "<b cid='(\\d+)'[^>]*>([^<]*)</b>");
            Assert.AreEqual(1, entries.Count);
            StringAssert.StartsWith(subject, entries[0].Groups[2].Value);
            using (var r = site.Get("/File/readfile.aspx?CID=" + entries[0].Groups[1].Value))
            using (var reader = new System.IO.StreamReader(r.GetResponseStream(), System.Text.Encoding.GetEncoding("gb2312"))) return reader.ReadToEnd();
        }

        /// <summary>The system parameters the page reads: the management database and its folders and users (the administrator).</summary>
        static IDisposable Settings(long folder)
        {
            var all = new All();
            all.Items.Add(Data.SysPara("ManagementDatabase", "quatatix"));
            foreach (string kind in new[] { "Other", "Sales", "Tech" })
            {
                all.Items.Add(Data.SysPara("Management" + kind + "PID", folder.ToString()));
                all.Items.Add(Data.SysPara("Management" + kind + "UID", "1"));
            }
            return all;
        }

        sealed class All : IDisposable
        {
            public readonly System.Collections.Generic.List<IDisposable> Items = new System.Collections.Generic.List<IDisposable>();
            public void Dispose() { Items.ForEach(d => d.Dispose()); }
        }

        static string Check(Site site, string name) { return Site.Text(site.Get("/Web/ValmenixWeb/CheckName.aspx?Name=" + Uri.EscapeDataString(name))); }

        static string SignUp(Site site, string name)
        {
            var form = new System.Collections.Specialized.NameValueCollection {
                { "ActionType", "ZMhuodong" }, { "textfield", name }, { "textarea2", "说明" }, { "textfield2", "张三" }, { "textfield4", "30" },
                { "radio", "男" }, { "textfield7", "北京路1号" }, { "textfield6", "12345678" }, { "textfield10", "a@b.c" }, { "cheakbox1", "OK" } };
            return Site.Text(site.Post("/Web/ActionPage.aspx", form));
        }
    }
}
