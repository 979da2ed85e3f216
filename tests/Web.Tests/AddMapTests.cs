using System;
using System.Collections.Specialized;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>150 GeogMap/add_map.aspx, a map's picture uploaded; 229's File/ReadFile.aspx?MapId= gives it back.</summary>
    [TestFixture]
    public class AddMapTests
    {
        static readonly byte[] Png = Convert.FromBase64String("iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mP8z8BQDwAEhQGAhKmMIQAAAABJRU5ErkJggg==");

        [Test]
        public void StoresEachMapUnderItsOwnId()
        {
            var site = new Site();
            site.LoginAsAdmin();
            int one = Upload(site, "地图一", "a.png"), two = Upload(site, "地图二", "b.jpg");
            Assert.AreNotEqual(one, two);
            using (var map = site.Get("/File/ReadFile.aspx?CID=0&MapId=" + one))
            {
                CollectionAssert.AreEqual(Png, Bytes(map));
                StringAssert.EndsWith(".png", map.Headers["Content-Disposition"]);
            }
            // A PNG named .jpg keeps the type its picture has.
            using (var map = site.Get("/File/ReadFile.aspx?CID=0&MapId=" + two)) StringAssert.EndsWith(".png", map.Headers["Content-Disposition"]);
        }

        internal static int Upload(Site site, string name, string fileName)
        {
            string page = Site.Text(site.Get("/GeogMap/add_map.aspx"));
            string answer = Site.Text(site.PostFile("/GeogMap/add_map.aspx", page, "File1", fileName, Png, new NameValueCollection { { "GeogText", name }, { "__EVENTTARGET", "Button1" } }));
            return int.Parse(Regex.Match(answer, "getElementById\\('MapId'\\).value='(\\d+)'").Groups[1].Value);
        }

        static byte[] Bytes(HttpWebResponse response)
        {
            var buffer = new System.IO.MemoryStream();
            response.GetResponseStream().CopyTo(buffer);
            return buffer.ToArray();
        }
    }
}
