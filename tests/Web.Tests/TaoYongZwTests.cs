using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using System.Text;
using NUnit.Framework;
using ZaltaTro;

namespace Web.Tests
{
    /// <summary>070 Property/TaoYongZW.aspx?CID=, opened by the card's 套用模板 (217): a body-text template (under a #FileTpls folder) copied into a file.</summary>
    [TestFixture]
    public class TaoYongZwTests
    {
        [Test]
        public void CopiesTheTemplatePickedIntoTheFile()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long tpls = Data.Templates("#FileTpls");
            long one = Template(tpls, "<p>通知</p>"), two = Template(tpls, "<p>请示</p>");
            long file = Data.AddFile(Convert.ToInt64(Data.AddCategory(0, "公文", null).Rows[0]["ID"]), "公文");
            StringAssert.Contains("onclick=\"fTymb()\" href=\"#\">套用模板</a>", Site.Text(site.Get("/Property/mireMexCards.aspx?ItemID=" + file)));
            string path = "/Property/TaoYongZW.aspx?CID=" + file, page = Site.Text(site.Get(path));
            StringAssert.Contains("src=\"Card_OT.aspx?Card=zwmb&amp;CID=" + tpls + "\"", page);
            string applied = Apply(site, path, page, one);
            Assert.AreEqual("<Script>parent.returnValue=1;parent.closeWin()</Script>", applied.Substring(0, 55));
            StringAssert.DoesNotContain("returnValue", applied.Substring(55), "the template is copied once a request");
            Assert.AreEqual("<p>通知</p>", Body(site, file));
            Apply(site, path, page, two);
            Assert.AreEqual("<p>请示</p>", Body(site, file));
            StringAssert.DoesNotContain("returnValue", Apply(site, path, page, null));
            Assert.AreEqual("<p>请示</p>", Body(site, file));
        }

        static long Template(long folder, string body)
        {
            long id = Data.AddFile(folder, "模板");
            byte[] content = Encoding.UTF8.GetBytes(body);
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                ClToMod.rsToBin(ref content, id, Data.Admin, ".html", "Files", cn);
            }
            return id;
        }

        /// <summary>The dialog posted back as the list's 套用 does: the template's ID in TaoCID.</summary>
        static string Apply(Site site, string path, string page, long? template)
        {
            return Site.Text(site.PostBack(path, page, "TaoCID", template?.ToString() ?? ""));
        }

        static string Body(Site site, long file) { return Site.Text(site.Get("/File/ReadFile.aspx?CID=" + file)); }
    }
}
