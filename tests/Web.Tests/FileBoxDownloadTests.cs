using System;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using NUnit.Framework;
using ZaltaTro;

namespace Web.Tests
{
    /// <summary>253 FileBox/Download.aspx (CID, Sequence, Login), the file box list's 下载: an entry's content in slices, resumed from a Range header's start.</summary>
    [TestFixture]
    public class FileBoxDownloadTests
    {
        static readonly byte[] Content = Enumerable.Range(0, 23456).Select(i => (byte)(i * 13 + i / 256)).ToArray();

        [Test]
        public void TheFileBoxListsLinkTheDownloadWithTheUsersLogin()
        {
            long id = Stored();
            var site = new Site();
            site.LoginAsAdmin();
            string login = Regex.Match(site.Ajax("FileBox_Filelist,Web", "GetLoginStr", "{}"), "\"value\":\"([^\"]*)\"").Groups[1].Value;
            // A download tool sends no session: the page logs in from Login.
            var response = Download("/FileBox/Download.aspx?CID=" + id + "&Sequence=0&Login=" + login, null, null);
            Assert.AreEqual(200, (int)response.StatusCode);
            CollectionAssert.AreEqual(Content, Body(response));
        }

        [Test]
        public void ARangeResumesFromItsStart()
        {
            var site = new Site();
            site.LoginAsAdmin();
            var response = Download("/FileBox/Download.aspx?CID=" + Stored() + "&Sequence=0", site, 20000);
            Assert.AreEqual(206, (int)response.StatusCode);
            Assert.AreEqual("bytes 20000-23455/23456", response.Headers["Content-Range"].Trim());
            CollectionAssert.AreEqual(Content.Skip(20000).ToArray(), Body(response));
        }

        /// <summary>A new file entry whose content is put in as the program puts it (rsToBin: filetemp, then WriteFile into Files).</summary>
        static long Stored()
        {
            long id = Data.AddFile(0, "报告");
            byte[] content = Content;
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                ClToMod.rsToBin(ref content, id, Data.Admin, ".bin", "Files", cn);
            }
            return id;
        }

        static HttpWebResponse Download(string path, Site site, int? from)
        {
            var request = (HttpWebRequest)WebRequest.Create(Site.Root + path);
            request.CookieContainer = new CookieContainer();
            if (site != null) request.CookieContainer.Add(new Uri(Site.Root), new Cookie("ASP.NET_SessionId", site.Cookie("ASP.NET_SessionId"), "/"));
            if (from != null) request.AddRange(from.Value);
            return (HttpWebResponse)request.GetResponse();
        }

        static byte[] Body(HttpWebResponse response)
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
