using System;
using System.Collections.Specialized;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>053 MisFrame/redescription.aspx?SV=&amp;DB=, the tree menu's 修改描述: a form that posts to 233's redesc.aspx.</summary>
    [TestFixture]
    public class RedescriptionTests
    {
        const string Server = "127.0.0.1,1433";

        static string Post(Site site, string page, string desc)
        {
            return Site.Text(site.PostBack("/MisFrame/redesc.aspx", page, "Submit1", "确定",
                new NameValueCollection { { "Hidden1", "DB" }, { "Text1", desc }, { "Text2", Server }, { "Text3", "quatatix" } }));
        }

        [Test]
        public void ADatabasesDescriptionIsChangedThroughTheForm()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("showModalDialog(\"redescription.aspx?SV=", Site.Text(site.Get("/MisFrame/tree.aspx")));
            string path = "/MisFrame/redescription.aspx?SV=" + Uri.EscapeDataString(Server) + "&DB=quatatix", page = Site.Text(site.Get(path));
            StringAssert.Contains("action=\"redesc.aspx\"", page);
            StringAssert.Contains("id=\"Hidden1\" type=\"hidden\" value=\"DB\"", page);
            try
            {
                StringAssert.Contains("rWDesc('档案库')", Post(site, page, "档案库"));
                StringAssert.Contains("id=\"Text1\" type=\"text\" size=\"40\" value=\"档案库\"", Site.Text(site.Get(path)));
            }
            finally { Post(site, page, ""); }
            // A database without a description shows its own name.
            StringAssert.Contains("id=\"Text1\" type=\"text\" size=\"40\" value=\"quatatix\"", Site.Text(site.Get(path)));
        }

        [Test]
        public void TheNetworkAndAServerAreDescribedAtTheirLevel()
        {
            var site = new Site();
            site.LoginAsAdmin();
            using (Data.SysPara("gAllNet", "公司网络"))
                StringAssert.Contains("整个网络描述:</td><td><input name=\"Text1\" id=\"Text1\" type=\"text\" size=\"40\" value=\"公司网络\"", Site.Text(site.Get("/MisFrame/redescription.aspx")));
            StringAssert.Contains("id=\"Hidden1\" type=\"hidden\" value=\"SV\"", Site.Text(site.Get("/MisFrame/redescription.aspx?SV=" + Uri.EscapeDataString(Server))));
        }
    }
}
