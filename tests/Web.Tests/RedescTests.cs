using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>233 MisFrame/redesc.aspx: the description dialog's form (Hidden1 the level, Text1 the description, Text2 the server, Text3 the database).</summary>
    [TestFixture]
    public class RedescTests
    {
        const string Server = "127.0.0.1,1433";

        static string Redesc(Site site, string type, string desc, string db = "")
        {
            return Site.Text(site.Post("/MisFrame/redesc.aspx", new NameValueCollection { { "Hidden1", type }, { "Text1", desc }, { "Text2", Server }, { "Text3", db } }));
        }

        [Test]
        public void ADatabaseShowsItsNewDescriptionInTheTree()
        {
            var site = new Site();
            site.LoginAsAdmin();
            try
            {
                StringAssert.Contains("window.dialogArguments.parent.left.rWDesc('案卷库')", Redesc(site, "DB", "案卷库", "quatatix"));
                StringAssert.IsMatch("&amp;DB=quatatix\"[^>]*>案卷库</a>", Site.Text(site.Get("/MisFrame/tree.aspx")));
            }
            finally { Redesc(site, "DB", "", "quatatix"); }
        }

        [Test]
        public void AQuoteInTheDescriptionIsEscapedInTheScript()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("rWDesc('主\\'服务器')", Redesc(site, "SV", "主'服务器"));
        }
    }
}
