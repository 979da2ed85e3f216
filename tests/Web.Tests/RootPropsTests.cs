using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>223 Property_RootProp: a database's properties at MisFrame/MisDataBase.aspx, where RightPage sends the tree's database node (Id 0) and MisServer links its databases; the network's (no SV) at Property/rootprops.aspx.</summary>
    [TestFixture]
    public class RootPropsTests
    {
        [Test]
        public void TheTreesDatabaseNodeShowsItsProperties()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/MisFrame/RightPage.aspx?Id=0&SV=127.0.0.1%2c1433&DB=quatatix"));
            StringAssert.Contains("<td>性质:</td><td>数据库</td>", page);
            StringAssert.Contains("<td>数据库:</td><td>quatatix </td>", page);
            StringAssert.Contains("<td>收件箱:</td><td>未设置</td>", page);
            // MisServer's link to a database, in its letter case.
            StringAssert.Contains("<td>数据库:</td><td>quatatix </td>", Site.Text(site.Get("/MisFrame/misDataBase.aspx?SV=127.0.0.1%2c1433&DB=quatatix")));
            StringAssert.Contains("<td>性质:</td><td>整个网络</td>", Site.Text(site.Get("/Property/rootprops.aspx")));
        }
    }
}
