using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using NUnit.Framework;
using ZaltaTro;
using static ZaltaTro.ClTo_A;

namespace Web.Tests
{
    /// <summary>236 File/xmlhttp.aspx, the desktop client's endpoint: type 1 a folder's paths and parts as XML, type 2 a part of a file's content.</summary>
    [TestFixture]
    public class XmlHttpTests
    {
        static readonly byte[] Content = Enumerable.Range(0, 5000).Select(i => (byte)(i % 251)).ToArray();

        [Test]
        public void ListsAFolderThenGivesAFilesParts()
        {
            var site = DesktopLogin();
            string name = "导出" + Guid.NewGuid().ToString("N").Substring(0, 6);
            long folder = Convert.ToInt64(Data.AddCategory(0, name, "").Rows[0]["ID"]), first = Stored(folder, "甲"), second = Stored(folder, "乙");
            string xml = System.Text.Encoding.GetEncoding("gb2312").GetString(Answer(site, Form("1", folder, 0, 0)));
            StringAssert.Contains("<FileName>" + name + "</FileName>", xml);
            foreach (long file in new[] { first, second })
                StringAssert.Contains("<FileData FID=\"" + file + "\" EID=\"0\">\n            <FilePart PID=\"1\">0-5000</FilePart>", xml.Replace("\r", ""));
            StringAssert.Contains("<FilePath>\\" + name + "\\</FilePath>", xml);
            CollectionAssert.AreEqual(Content.Skip(1000).Take(3000).ToArray(), Part(site, second, 1000, 4000));
            // A part asked past the end: the content, as much as there is (the rest of the part left empty).
            CollectionAssert.AreEqual(Content.Concat(new byte[1000]).ToArray(), Part(site, first, 0, 6000));
        }

        [Test]
        public void APartAskedWithoutTheServersNameComesFromTheSitesOwnDatabase()
        {
            var site = DesktopLogin();
            long file = Stored(Convert.ToInt64(Data.AddCategory(0, "导出" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]), "甲");
            var form = Form("2", file, 0, 100);
            form.Remove("SV");
            form.Remove("DB");
            CollectionAssert.AreEqual(Content.Take(100).ToArray(), Answer(site, form));
        }

        [Test]
        public void AFileAnotherUserReadIsNotGivenToALoginThatGetFileContentRefuses()
        {
            // A user logged in at the desktop whose password has since changed: his cookie's password no longer opens files.
            string name;
            int uid = Data.Register("pw", out name);
            var other = new Site();
            other.Get("/MisFrame/login.aspx?lgt=MM&x1=" + name + "&x2=pw").Close();
            var change = new ClTo_U.Cls_UpdatePassword { OperationUid = uid, Password = Data.Hash("pw"), NewPassword = Data.Hash("new") };
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            change.UpdatePassword(ref cn);
            cn.Dispose();
            long file = Stored(Convert.ToInt64(Data.AddCategory(0, "导出" + Guid.NewGuid().ToString("N").Substring(0, 6), "").Rows[0]["ID"]), "甲");
            CollectionAssert.AreEqual(Content.Take(100).ToArray(), Part(DesktopLogin(), file, 0, 100));
            CollectionAssert.AreEqual(new byte[100], Part(other, file, 0, 100));
        }

        /// <summary>The desktop tools' login (login.aspx?lgt=MM), which leaves the cookie login that the endpoint reads.</summary>
        static Site DesktopLogin()
        {
            var site = new Site();
            site.Get("/MisFrame/login.aspx?lgt=MM&svn=127.0.0.1,1433&dbn=quatatix&rolusr=sa&rolpsw=sa&x1=admin&x2=admin").Close();
            return site;
        }

        static NameValueCollection Form(string type, long cid, long start, long end)
        {
            return new NameValueCollection { { "type", type }, { "CID", cid.ToString() }, { "SV", "127.0.0.1,1433" }, { "DB", "quatatix" }, { "Seq", "0" }, { "partStart", start.ToString() }, { "partEnd", end.ToString() } };
        }

        static byte[] Part(Site site, long file, long start, long end) { return Answer(site, Form("2", file, start, end)); }

        static byte[] Answer(Site site, NameValueCollection form)
        {
            using (var response = site.Post("/File/xmlhttp.aspx", form))
            using (var body = new MemoryStream())
            {
                response.GetResponseStream().CopyTo(body);
                return body.ToArray();
            }
        }

        static long Stored(long folder, string subject)
        {
            var add = new Cls_AddFile { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "新建", ToFolderID = folder, Subject = subject, Suffix = ".bin", FileDate = DateTime.Now.ToString() };
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            try
            {
                cn.Open();
                long id = Convert.ToInt64(add.AddFile(ref cn).Rows[0]["ID"]);
                byte[] content = Content;
                ClToMod.rsToBin(ref content, id, Data.Admin, ".bin", "Files", cn);
                return id;
            }
            finally { cn.Dispose(); }
        }
    }
}
