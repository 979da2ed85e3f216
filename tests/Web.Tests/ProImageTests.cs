using System;
using System.Data.SqlClient;
using NUnit.Framework;
using static ZaltaTro.ClTo_A;

namespace Web.Tests
{
    /// <summary>281 Property/ProImage.aspx?ItemID=, an entry's header in the property cards: its type, size, a person's photo, a goods entry's stock alert.</summary>
    [TestFixture]
    public class ProImageTests
    {
        [Test]
        public void ShowsTheTypeOfAFolderAndAFile()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long folder = Convert.ToInt64(Data.AddCategory(0, "类", "").Rows[0]["ID"]);
            StringAssert.Contains("<span id=\"LabSuffix\">基本类</span>", Site.Text(site.Get("/Property/ProImage.aspx?ItemID=" + folder)));
            StringAssert.Contains("<span id=\"LabSuffix\">HTML文件</span>", Site.Text(site.Get("/Property/ProImage.aspx?ItemID=" + Data.AddFile(folder, "文"))));
        }

        [Test]
        public void APersonsPhotoGoesUpAndIsDeleted()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long person = Add(1, 0, 0);
            string path = "/Property/ProImage.aspx?ItemID=" + person, page = Site.Text(site.Get(path));
            StringAssert.Contains("ImgPhoto.aspx?CID=" + person + "&amp;TAB=personphoto", page);
            site.PostFile(path, page, "tfile", "me.jpg", new byte[] { 0xFF, 0xD8, 1, 2 }).Close();
            Assert.AreEqual(4L, Sql("select length(ConTent) from personphoto where ID = " + person));
            site.PostFile(path, page, "tfile", "", new byte[0], new System.Collections.Specialized.NameValueCollection { { "XType", "DEL" } }).Close();
            Assert.IsNull(Sql("select length(ConTent) from personphoto where ID = " + person));
        }

        [Test]
        public void GoodsAboveTheirLimitAreShown()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long goods = Add(4, 10, 2);
            Sql("insert into GoodsMaxMin (CID, MaxQuantity, MinQuantity) values (" + goods + ", 5, 1)");
            StringAssert.Contains(">超过高限:3</span>", Site.Text(site.Get("/Property/ProImage.aspx?ItemID=" + goods)));
        }

        static long Add(short kind, short quantity, short pages)
        {
            var add = new Cls_AddFile { OperationUid = Data.Admin, Password = Data.Hash("admin"), Operation = "新建", Subject = "条目", Suffix = ".htm", Kind = kind, Quantity = quantity, Pages = pages, FileDate = DateTime.Now.ToString() };
            var cn = Open();
            try { return Convert.ToInt64(add.AddFile(ref cn).Rows[0]["ID"]); } finally { cn.Dispose(); }
        }

        /// <summary>The first value SQL text gives in the stand-in's database, null for NULL.</summary>
        internal static object Sql(string text)
        {
            using (var cn = Open()) { var r = new SqlCommand(text, cn).ExecuteScalar(); return r is DBNull ? null : r; }
        }

        static SqlConnection Open()
        {
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            return cn;
        }
    }
}
