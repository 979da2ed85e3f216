using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 023 TWInfoManagement/EMailAtt.aspx: it sends itself an UploadID; a file uploaded is kept in FileTemp and handed
    /// to the dialog's opener (AddAtt) under its own name.
    /// </summary>
    [TestFixture]
    public class EMailAttTests
    {
        [Test]
        public void UploadsAFileAndHandsItOn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var first = site.Get("/TWInfoManagement/EMailAtt.aspx?Id=1");
            Assert.AreEqual(302, (int)first.StatusCode, Site.Text(first));
            string page = Site.Follow("/TWInfoManagement/EMailAtt.aspx?Id=1", first);
            StringAssert.Contains("UploadID=", page);
            string text = Site.Text(site.PostFile(page, Site.Text(site.Get(page)), "File1", "报告.txt", new byte[] { 65, 66 },
                new NameValueCollection { { "Button2", "上传" } }));
            StringAssert.IsMatch(@"AddAtt\('\d+','报告.txt','", text);
        }
    }
}
