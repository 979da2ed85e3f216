using System;
using System.Collections.Specialized;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Net;
using System.Xml;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>270 MisFrame/rightmenu.aspx: the context menu of a tree node (MenuData.xml) that the user's rights allow.</summary>
    [TestFixture]
    public class RightMenuTests
    {
        const string Page = "/MisFrame/rightmenu.aspx";
        const string Sv = "127.0.0.1,1433", Db = "quatatix";

        static Site Admin()
        {
            var site = new Site();
            site.LoginAsAdmin();
            return site;
        }

        /// <summary>Posts the tree's form fields, as its client script does, and gives the menu's item ids and whether each is enabled.</summary>
        static string[] Menu(Site site, NameValueCollection form)
        {
            HttpWebResponse r = site.Post(Page, form);
            if (r.StatusCode != HttpStatusCode.OK) Assert.Fail(Site.Text(r));
            StringAssert.StartsWith("text/xml", r.ContentType);
            var doc = new XmlDocument();
            using (r) doc.Load(r.GetResponseStream());
            return doc.SelectNodes("/Root/MenuItem/MenuItem").Cast<XmlElement>()
                .Select(e => e.GetAttribute("mId") + "=" + e.GetAttribute("mEnable")).ToArray();
        }

        static NameValueCollection Node(string mpara, string db = Db)
        {
            return new NameValueCollection { { "sv", Sv }, { "db", db }, { "cid", "5" }, { "mpara", mpara }, { "istv", "true" } };
        }

        [Test]
        public void AnAdministratorGetsEveryItemOfTheNode()
        {
            CollectionAssert.AreEqual(new[] { "m1=1", "m36=1", "m37=1", "m38=1", "m39=1", "m40=1", "m41=1", "m45=1", "m46=1", "m102=1", "m107=1", "m108=1" }, Menu(Admin(), Node("DB,5")));
        }

        [Test]
        public void AUserWithoutRightsOnTheNodeGetsFewerItems()
        {
            string name = "rm" + DateTime.Now.Ticks;
            AddUser(name, "pw");
            var site = new Site();
            StringAssert.Contains("parent.closeWin();", site.Login(name, "pw"));
            CollectionAssert.AreEqual(new[] { "m1=1", "m36=0", "m37=1", "m38=0", "m39=0", "m107=1", "m108=1" }, Menu(site, Node("DB,5")));
        }

        [Test]
        public void InASearchListTheNewAndUploadItemsAreLeftOut()
        {
            // The page leaves out items 102, 45 and 46 when mpara names SEARCH; the level stays the DB one.
            CollectionAssert.AreEqual(new[] { "m1=1", "m36=1", "m37=1", "m38=1", "m39=1", "m40=1", "m41=1", "m107=1", "m108=1" }, Menu(Admin(), Node("SEARCH,DB,5")));
        }

        [Test]
        public void WithoutItsFormValuesItTakesTheLoginDatabase()
        {
            CollectionAssert.AreEqual(new[] { "m1=1", "m36=1", "m37=1", "m38=1", "m39=1", "m40=1", "m41=1", "m45=1", "m46=1", "m102=1", "m107=1", "m108=1" }, Menu(Admin(), new NameValueCollection { { "mpara", "DB,1" } }));
        }

        [Test]
        public void ADatabaseItCannotOpenFallsBackToTheLoginDatabase()
        {
            // mpara becomes "DB,5" there, so the level the form asked for (none here) no longer matters.
            CollectionAssert.AreEqual(new[] { "m1=1", "m36=1", "m37=1", "m38=1", "m39=1", "m40=1", "m41=1", "m45=1", "m46=1", "m102=1", "m107=1", "m108=1" }, Menu(Admin(), Node("", "nosuchdb")));
        }

        /// <summary>Adds a user (no rights anywhere) through the stand-in's AddUser, as the administrator.</summary>
        static void AddUser(string name, string password)
        {
            using (var cn = new SqlConnection("Data Source=" + Sv + ";uid=sa;pwd=sa;Initial Catalog=" + Db))
            {
                cn.Open();
                var cmd = new SqlCommand("AddUser", cn) { CommandType = CommandType.StoredProcedure };
                cmd.Parameters.AddWithValue("@OperationUid", 10001);
                cmd.Parameters.AddWithValue("@Pslwd", "21232F297A57A5A743894A0E4A801FC3");
                cmd.Parameters.AddWithValue("@Name", name);
                cmd.Parameters.AddWithValue("@CName", name);
                cmd.Parameters.AddWithValue("@UserPslwd", System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(password, "MD5"));
                cmd.Parameters.AddWithValue("@UidMode", 0);
                cmd.ExecuteNonQuery();
            }
        }
    }
}
