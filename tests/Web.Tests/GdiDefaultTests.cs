using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>188 Text/GDI/Default.aspx, a test page: the icon GARRAVEX's GetCreat makes for the .HTML type.</summary>
    [TestFixture]
    public class GdiDefaultTests
    {
        [Test]
        public void ShowsTheIconOfTheType()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string src = Regex.Match(Site.Text(site.Get("/Text/GDI/Default.aspx")), "<img id=\"Image1\" src=\"([^\"]+)\"").Groups[1].Value;
            using (var image = site.Get(new System.Uri(new System.Uri(Site.Root + "/Text/GDI/Default.aspx"), src.Replace("&amp;", "&")).PathAndQuery))
                StringAssert.StartsWith("image/", image.ContentType);
        }
    }
}
