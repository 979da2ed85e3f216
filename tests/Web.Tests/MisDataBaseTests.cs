using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// MisFrame/MisDataBase.aspx, a database's overview: the tree's database node (RightPage.aspx?Id=0), 044's links
    /// (misDataBase.aspx), 027's 返回上级 from the top and 041's right frame show the database and its top categories,
    /// each opening its list.
    /// </summary>
    [TestFixture]
    public class MisDataBaseTests
    {
        [Test]
        public void ATopCategoryIsListedAndOpensItsList()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string name = "类" + System.Guid.NewGuid().ToString("N").Substring(0, 6);
            long cid = System.Convert.ToInt64(Data.AddCategory(0, name, "tag").Rows[0]["ID"]);
            string page = Site.Text(site.Get("/MisFrame/RightPage.aspx?Id=0&SV=127.0.0.1%2c1433&DB=quatatix"));
            string link = Regex.Match(page, "<a href=\"([^\"]*)\" id=\"" + cid + "\" target=\"_self\">" + name + "</a>").Groups[1].Value;
            Assert.AreEqual("../File/Filelist.aspx?SV=127.0.0.1%2c1433&amp;DB=quatatix&amp;CID=" + cid, link);
            StringAssert.Contains(name, Site.Text(site.Get("/File/Filelist.aspx?SV=127.0.0.1%2c1433&DB=quatatix&CID=" + cid)));
        }

        [Test]
        public void TheServersLinkAndTheListsWayBackUpOpenIt()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string server = Site.Text(site.Get("/MisFrame/MisServer.aspx?SV=127.0.0.1%2c1433"));
            string link = System.Web.HttpUtility.HtmlDecode(Regex.Match(server, "<a href=\"(misDataBase.aspx[^\"]*DB=mingcheng[^\"]*)\"").Groups[1].Value);
            StringAssert.Contains("127.0.0.1,1433 \\ mingcheng", Site.Text(site.Get("/MisFrame/" + link)));
            // 027's 返回上级 at the database's own list (CID 0) sends it up, the description in GB2312.
            string path = "/File/Filelist.aspx?SV=127.0.0.1,1433&DB=quatatix&CID=0", list = Site.Text(site.Get(path));
            string up = Site.Follow(path, site.PostBack(path, list, "__EVENTTARGET", "LinkButton_Return"));
            StringAssert.StartsWith("/MisFrame/misDataBase.aspx?DbDesc=", up);
            StringAssert.Contains(">客户资料</a>", Site.Text(site.Get(up)));
        }

        [Test]
        public void TheDatabasesOwnDescriptionIsShownOverTheOneSent()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string desc = "收文" + System.Guid.NewGuid().ToString("N").Substring(0, 4);
            const string Add = "/MisFrame/AddDatabase.aspx?SV=127.0.0.1,1433";
            site.PostBack(Add, Site.Text(site.Get(Add)), "Submit1", "确定", new System.Collections.Specialized.NameValueCollection { { "Select1", "quatatix2" }, { "Description", desc } }).Close();
            // 163 and 027 send theirs in GB2312, which reads garbled here; one with none sent is named by the database.
            StringAssert.Contains("<title>" + desc + "</title>", Site.Text(site.Get("/MisFrame/misDataBase.aspx?DbDesc=%CA%D5%CE%C4&SV=127.0.0.1,1433&Db=quatatix2")));
            StringAssert.Contains("<title>mingcheng</title>", Site.Text(site.Get("/MisFrame/misDataBase.aspx?sv=127.0.0.1,1433&db=mingcheng&dbdesc=")));
        }
    }
}
