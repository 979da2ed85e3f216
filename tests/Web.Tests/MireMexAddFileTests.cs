using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>332 File/mireMexAddFile.aspx?CID=, the tree's 新建文件 dialog: a type and date, given back for the new entry's card (086).</summary>
    [TestFixture]
    public class MireMexAddFileTests
    {
        [Test]
        public void TheTypeAndDateChosenMakeTheNewFileOnItsCard()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "新文件" + Guid.NewGuid().ToString("N").Substring(0, 6);
            long folder = Convert.ToInt64(Data.AddCategory(0, name, "").Rows[0]["ID"]);
            string path = "/File/mireMexAddFile.aspx?CID=" + folder;
            string page = Site.Text(site.Get(path));
            StringAssert.Contains("路径：&nbsp;&nbsp;\\" + name, page);
            Assert.AreEqual("<Script>window.returnValue='0\\u0026IsTl=3\\u0026PID=" + folder + "\\u0026Suf=.doc\\u0026Date=2024-05-06';window.close()</Script>", Add(site, path, page, ".doc", "2024-05-06"));
            // No date: the card takes today's.
            Add(site, path, page, ".txt", "");
            Assert.AreEqual(".doc:2024-05-06," + ".txt:" + DateTime.Now.ToString("yyyy-MM-dd"),
                ProImageTests.Sql("select group_concat(Suffix || ':' || substr(FileDate, 1, 10)) from (select * from Catalog where PID = " + folder + " order by ID)"));
        }

        /// <summary>确定, then the card page that the tree opens with the answer.</summary>
        static string Add(Site site, string path, string page, string suffix, string date)
        {
            string answer = Site.Text(site.PostBack(path, page, "__EVENTTARGET", "butSubmit", new NameValueCollection { { "Suffix", suffix }, { "FileDate", date } }));
            string query = Regex.Unescape(Regex.Match(answer, "returnValue='([^']*)'").Groups[1].Value);
            StringAssert.Contains("MyProCard", Site.Text(site.Get("/Property/mireMexCards.aspx?ItemID=" + query + "&ISTV=true")));
            return answer;
        }
    }
}
