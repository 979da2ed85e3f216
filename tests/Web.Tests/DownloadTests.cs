using System;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using NUnit.Framework;
using ZaltaTro;

namespace Web.Tests
{
    /// <summary>209 File/Download.aspx (CID, Sequence): an entry's stored content, resumed from a Range header's start.</summary>
    [TestFixture]
    public class DownloadTests
    {
        static readonly byte[] Content = Enumerable.Range(0, 25000).Select(i => (byte)(i * 7 + i / 256)).ToArray();

        [Test]
        public void DownloadsTheWholeContent()
        {
            var response = Download(Stored(Content), null);
            Assert.AreEqual(200, (int)response.StatusCode);
            StringAssert.StartsWith("attachment;filename=", response.Headers["Content-Disposition"]);
            CollectionAssert.AreEqual(Content, Body(response));
        }

        [Test]
        public void ARangeResumesFromItsStart()
        {
            var response = Download(Stored(Content), 15000);
            Assert.AreEqual(206, (int)response.StatusCode);
            Assert.AreEqual("bytes 15000-24999/25000", response.Headers["Content-Range"].Trim());
            CollectionAssert.AreEqual(Content.Skip(15000).ToArray(), Body(response));
        }

        /// <summary>A new file entry whose content is put in as the program puts it (rsToBin: filetemp, then WriteFile into Files).</summary>
        internal static long Stored(byte[] content)
        {
            long id = Data.AddFile(0, "报告");
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                ClToMod.rsToBin(ref content, id, Data.Admin, ".bin", "Files", cn);
            }
            return id;
        }

        /// <summary>Asks for the download as the logged-in administrator's browser does; from given, with the header Range: bytes=from-.</summary>
        static HttpWebResponse Download(long id, int? from)
        {
            var site = new Site();
            site.LoginAsAdmin();
            return Download("/File/Download.aspx?CID=" + id + "&Sequence=0", site, from);
        }

        /// <summary>Asks for path in site's session (none when site is null); from given, with the header Range: bytes=from- (bytes=from-to with to).</summary>
        internal static HttpWebResponse Download(string path, Site site, int? from, int? to = null)
        {
            var request = (HttpWebRequest)WebRequest.Create(Site.Root + path);
            request.CookieContainer = new CookieContainer();
            if (site != null) request.CookieContainer.Add(new Uri(Site.Root), new Cookie("ASP.NET_SessionId", site.Cookie("ASP.NET_SessionId"), "/"));
            if (to != null) request.AddRange(from.Value, to.Value);
            else if (from != null) request.AddRange(from.Value);
            return (HttpWebResponse)request.GetResponse();
        }

        internal static byte[] Body(HttpWebResponse response)
        {
            using (response)
            using (var body = new MemoryStream())
            {
                response.GetResponseStream().CopyTo(body);
                return body.ToArray();
            }
        }
    }
}
