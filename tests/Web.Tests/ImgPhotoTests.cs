using System;
using System.IO;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>105 Property/ImgPhoto.aspx?CID=&amp;TAB=, framed by 281's ProImage (a person's photo) and 219's Card_OW (an .htm description).</summary>
    [TestFixture]
    public class ImgPhotoTests
    {
        static long Entry(string suffix, string table, string content)
        {
            long id = Data.AddFile(Convert.ToInt64(Data.AddCategory(0, "人", "").Rows[0]["ID"]), "张三");
            ProImageTests.Sql("update Catalog set Suffix = '" + suffix + "' where ID = " + id);
            ProImageTests.Sql("insert or replace into " + table + " (ID, ConTent) values (" + id + ", x'" + content + "')");
            return id;
        }

        [Test]
        public void APhotoAndAnHtmDescriptionAreShown()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long person = Entry(".htm", "personphoto", "FFD80102");
            using (var r = site.Get("/Property/ImgPhoto.aspx?CID=" + person + "&TAB=personphoto"))
            {
                var bytes = new MemoryStream();
                r.GetResponseStream().CopyTo(bytes);
                CollectionAssert.AreEqual(new byte[] { 0xFF, 0xD8, 1, 2 }, bytes.ToArray());
            }
            // The description is gb2312: 说明.
            StringAssert.Contains("<b>说明</b>", Site.Text(site.Get("/Property/ImgPhoto.aspx?CID=" + Entry(".htm", "Files", "3C623ECBB5C3F73C2F623E") + "&TAB=files")));
        }

        [Test]
        public void ADescriptionThatIsNoHtmIsNotShown()
        {
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.DoesNotContain("说明", Site.Text(site.Get("/Property/ImgPhoto.aspx?CID=" + Entry(".doc", "Files", "3C623ECBB5C3F73C2F623E") + "&TAB=files")));
        }
    }
}
