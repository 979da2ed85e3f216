using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>181 Text/Default4.aspx, a test page: 003's ArrayValue written to text and read back, its values by name.</summary>
    [TestFixture]
    public class Default4Tests
    {
        [Test]
        public void TheValuesComeBackFromTheirText()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/Text/Default4.aspx"));
            StringAssert.Contains("名:中文列名<br>值:测试中文英文混合dsadasddsad<hr>", page);
            StringAssert.Contains("名:测试特殊符号&34das=$&^*(*1<br>值:()&^$%&*^*(&<hr>", page);
            StringAssert.Contains("题目FFFFFFF", page);
        }
    }
}
