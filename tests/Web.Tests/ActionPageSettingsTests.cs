using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>096 Web/ActionPage.aspx on the settings a new database is given (Seed.sql): a folder under the top for each kind, the administrator as the one it goes to.</summary>
    [TestFixture]
    public class ActionPageSettingsTests
    {
        [Test]
        public void FeedbackAndAPurchaseAreFiledInTheirFoldersForTheAdministrator()
        {
            var forms = new[] {
                ("Other", "意见反馈", "[意见反馈][IP:", new NameValueCollection { { "ActionType", "Jianyiandfankui" }, { "textfield", "张三" }, { "textarea", "希望增加导出功能" } }),
                ("Sales", "在线购买", "[在线购买]档案系统（2套）", new NameValueCollection { { "ActionType", "OnlineBuy" }, { "textfield", "王五" }, { "textfield2", "乙公司" }, { "select", "档案系统" }, { "textfield4", "2" }, { "textfield5", "021-5678" } }) };
            foreach (var (kind, folder, subject, form) in forms)
            {
                string pid = FileEditTests.Sql("select SysValue from SysPara where SysPara = 'Management" + kind + "PID'");
                Assert.AreEqual(folder, FileEditTests.Sql("select Subject from Catalog where PID is null and ID = " + pid));
                Assert.AreEqual(Data.Admin.ToString(), FileEditTests.Sql("select SysValue from SysPara where SysPara = 'Management" + kind + "UID'"));
                StringAssert.Contains("你的申请已提交！", Site.Text(new Site().Post("/Web/ActionPage.aspx", form)));
                string id = FileEditTests.Sql("select max(ID) from Catalog where PID = " + pid + " and Subject like '" + subject + "%'");
                // Its process mail's next step (校对) goes to the administrator.
                Assert.AreEqual("1", FileEditTests.Sql("select count(*) from MailTo where CID = " + id + " and Receiver = '系统管理员'"));
            }
        }
    }
}
