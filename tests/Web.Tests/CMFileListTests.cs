using System;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>120 Client_Management/CMFileList.aspx, a client's files (not its folders), each deleted by its 删除.</summary>
    [TestFixture]
    public class CMFileListTests
    {
        [Test]
        public void ListsTheFilesAndDeletesOne()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long client = Convert.ToInt64(Data.AddCategory(0, "戊公司", "mireMexCM").Rows[0]["ID"]);
            long file = Data.AddFile(client, "报价单");
            Data.AddFile(client, "合同书");
            Data.AddCategory(client, "子目录", null);
            string path = "/Client_Management/CMFileList.aspx?CID=" + client;
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("合同书", page);
            StringAssert.DoesNotContain("子目录", page);
            string delete = Regex.Match(page, "id=\"LBDel" + file + "\" [^>]*__doPostBack\\(&#39;([^&]+)&#39;").Groups[1].Value;
            page = Site.Text(site.PostBack(path, page, "__EVENTTARGET", delete));
            StringAssert.DoesNotContain("报价单", page);
            StringAssert.Contains("合同书", page);
        }
    }
}
