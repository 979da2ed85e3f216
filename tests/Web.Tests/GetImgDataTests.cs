using System;
using System.Data.SqlClient;
using System.IO;
using System.Net;
using NUnit.Framework;
using ZaltaTro;

namespace Web.Tests
{
    /// <summary>247 File/getImgData.aspx, linked as /file/getImgData.aspx: a daybook's picture (Xtype=ReadDBImg) or the user's script (XType=ReadScript).</summary>
    [TestFixture]
    public class GetImgDataTests
    {
        /// <summary>Stores a picture as the editors do (rsToBin into DAYBOOKIMG, its name in Temp, or into QuatatixUserScript); gives its batch, the BID of the links.</summary>
        internal static int Store(byte[] content, long id, string suffix, string table, string name = "")
        {
            using (var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix"))
            {
                cn.Open();
                return ClToMod.rsToBin(ref content, id, Data.Admin, suffix, table, cn, name);
            }
        }

        static HttpWebResponse Get(Site site, string query)
        {
            var request = (HttpWebRequest)WebRequest.Create(Site.Root + "/file/getImgData.aspx?" + query);
            request.CookieContainer = new CookieContainer();
            request.CookieContainer.Add(new Uri(Site.Root), new Cookie("ASP.NET_SessionId", site.Cookie("ASP.NET_SessionId"), "/"));
            return (HttpWebResponse)request.GetResponse();
        }

        internal static byte[] Body(HttpWebResponse response, string type)
        {
            using (response)
            using (var body = new MemoryStream())
            {
                Assert.AreEqual(type, response.ContentType);
                response.GetResponseStream().CopyTo(body);
                return body.ToArray();
            }
        }

        [Test]
        public void EachPictureOfADaybookComesByItsNumberAndName()
        {
            long daybook = new Random().Next(100000, 999999);
            byte[] gif = { 71, 73, 70, 56, 57, 97, 1 }, jpg = { 255, 216, 255, 224, 2 };
            int first = Store(gif, daybook, ".gif", "DAYBOOKIMG", "DBRmtimgNo.1"), second = Store(jpg, daybook, ".jpg", "DAYBOOKIMG", "DBRmtimgNo.2");
            var site = new Site();
            site.LoginAsAdmin();
            string link = "dayBookID=" + daybook + "&Xtype=ReadDBImg&BID=";
            CollectionAssert.AreEqual(gif, Body(Get(site, link + first + "&ImgID=DBRmtimgNo.1"), "image/gif"));
            CollectionAssert.AreEqual(jpg, Body(Get(site, link + second + "&ImgID=DBRmtimgNo.2"), "image/jpeg"));
        }

        [Test]
        public void TheUsersScriptIsHisSignaturePicture()
        {
            byte[] bmp = { 66, 77, 3, 4, 5 };
            Store(bmp, Data.Admin, ".bmp", "QuatatixUserScript");
            var site = new Site();
            site.LoginAsAdmin();
            CollectionAssert.AreEqual(bmp, Body(Get(site, "XType=ReadScript"), "image/bmp"));
        }
    }
}
