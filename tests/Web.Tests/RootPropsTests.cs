using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>223 Property_RootProp, Property/rootprops.aspx: the properties of a database (SV, DB), else of the network.</summary>
    [TestFixture]
    public class RootPropsTests
    {
        [Test]
        public void ADatabaseAndTheNetworkShowTheirProperties()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/Property/rootprops.aspx?SV=127.0.0.1%2c1433&DB=quatatix"));
            StringAssert.Contains("<td>性质:</td><td>数据库</td>", page);
            StringAssert.Contains("<td>数据库:</td><td>quatatix </td>", page);
            StringAssert.Contains("<td>收件箱:</td><td>未设置</td>", page);
            StringAssert.Contains("<td>性质:</td><td>整个网络</td>", Site.Text(site.Get("/Property/rootprops.aspx")));
        }
    }
}
