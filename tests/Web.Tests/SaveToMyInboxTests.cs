using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>309 ProcessMail/SaveToMyInbox.aspx (ProcessMail_SaveToMyInbox): a process mail copied into the user's box.</summary>
    [TestFixture]
    public class SaveToMyInboxTests
    {
        [Test]
        public void SavesTheMailIntoTheBox()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long mail = Data.AddFile(0, "收文SaveToMyInbox");
            Data.AddMailTo(mail, Data.Admin, "审阅");
            string page = "/ProcessMail/SaveToMyInbox.aspx?CID=" + mail + "&BID=1";
            StringAssert.Contains("保存成功", Site.Text(site.PostBack(page, Site.Text(site.Get(page)), "button", "保存到我的文件")));
        }
    }
}
