using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>208 File/mireMexAddCategory.aspx, the dialog that adds a category, folder or archive under a node (PID, suf).</summary>
    [TestFixture]
    public class AddCategoryTests
    {
        [Test]
        public void AddsACategoryUnderTheTopAndAFolderInsideIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "类" + Guid.NewGuid().ToString("N").Substring(0, 6);
            long category = NewId(Add(site, 0, "Category", name));
            long folder = NewId(Add(site, category, "Folder", "文件夹", new NameValueCollection { { "Rela", "1 | # * " } }));
            StringAssert.Contains("<span id=\"Path\">\\" + name + "\\文件夹</span>", Site.Text(site.Get(Dialog(folder, "Folder"))));
            // A child whose Rela starts with 1 stands under the category: a second one can't be chosen.
            StringAssert.IsMatch("id=\"Radio5\"[^>]*disabled=\"disabled\"", Site.Text(site.Get(Dialog(category, "Folder"))));
        }

        [Test]
        public void AnArchiveWithoutANumberIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Add(site, 0, "Archive", "档案", new NameValueCollection { { "ArchiveNO", " " } });
            StringAssert.StartsWith("<script>alert('档号不能为空!!')</script>", page);
            StringAssert.DoesNotContain("ItemID=", page);
        }

        [Test]
        public void ADuplicateArchiveNumberIsAddedOnlyAfterTheConfirm()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string number = "A-" + Guid.NewGuid().ToString("N").Substring(0, 6);
            var fields = new NameValueCollection { { "ArchiveNO", number } };
            long first = NewId(Add(site, 0, "Archive", "档案1", fields));
            string page = Add(site, 0, "Archive", "档案2", fields);
            StringAssert.Contains("if(confirm(\"档号重复，是否继续？\")){document.getElementById(\"LinkButton1\").click();}", page);
            StringAssert.DoesNotContain("ItemID=", page);
            // The confirm clicks 继续 once the whole form is written, whose kind (档案) is still there to be posted.
            Assert.Greater(page.IndexOf("if(confirm(", StringComparison.Ordinal), page.IndexOf("</form>", StringComparison.Ordinal));
            StringAssert.Contains("<input value=\"#Archive\" id=\"Radio4\" type=\"radio\" name=\"Suffix\" checked=\"checked\" />", page);
            string answer = Site.Text(site.PostBack(Dialog(0, "Archive"), page, "__EVENTTARGET", "LinkButton1", Form("Archive", "档案2", fields)));
            long second = NewId(answer);
            Assert.Greater(second, first);
            Assert.AreEqual(number, Data.Entry(second)["ArchiveNo"]);
            StringAssert.DoesNotContain("confirm(", answer);
        }

        [Test]
        public void ACategoryWithAnEmptyNumberIsAdded()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long category = NewId(Add(site, 0, "Category", "无序号", new NameValueCollection { { "txtCategory_No", "" } }));
            Assert.AreEqual("无序号", Data.Entry(category)["Subject"]);
        }

        /// <summary>A new category under the top, added through the dialog; gives its ID.</summary>
        internal static long Category(Site site) { return NewId(Add(site, 0, "Category", "类" + Guid.NewGuid().ToString("N").Substring(0, 6))); }

        static string Dialog(long pid, string suf) { return "/File/mireMexAddCategory.aspx?PID=" + pid + "&suf=" + suf; }

        /// <summary>Opens the dialog under <paramref name="pid"/> and saves it with its kind's radio and the name given, as its button does.</summary>
        static string Add(Site site, long pid, string suf, string subject, NameValueCollection extra = null)
        {
            string page = Site.Text(site.Get(Dialog(pid, suf)));
            return Site.Text(site.PostBack(Dialog(pid, suf), page, "SubMit_B", "确定", Form(suf, subject, extra)));
        }

        static NameValueCollection Form(string suf, string subject, NameValueCollection extra)
        {
            var fields = new NameValueCollection { { "Suffix", "#" + suf }, { "Rela", " | # * " }, { "Mode", "0" }, { "Subject", subject }, { "txtCategory_No", "0" } };
            if (extra != null) foreach (string k in extra) fields[k] = extra[k];
            return fields;
        }

        /// <summary>The new node's ID in the script that opens its property cards.</summary>
        static long NewId(string page)
        {
            var m = Regex.Match(page, "NextPage\\(\"\\.\\./PropertyTest/mireMexCards\\.aspx\\?&IsTL=3&PID=\\d+&ItemID=(\\d+)&");
            Assert.IsTrue(m.Success, page);
            return long.Parse(m.Groups[1].Value);
        }
    }
}
