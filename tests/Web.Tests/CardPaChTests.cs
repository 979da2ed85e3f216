using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using NUnit.Framework;
using static ZaltaTro.ClTo_A;

namespace Web.Tests
{
    /// <summary>176 Property/Card_Pa_Ch.aspx?CID=&amp;Seq=, the paper copies list's 修改状态 (Card_OT): a copy's state and description.</summary>
    [TestFixture]
    public class CardPaChTests
    {
        [Test]
        public void ChangesTheCopyChosenOnly()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long file = Data.AddFile(0, "档案");
            var add = new Cls_AddPaper { OperationUid = Data.Admin, Password = Data.Hash("admin"), CID = file, Quantity = 2 };
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            add.AddPaper(ref cn);
            cn.Dispose();
            string path = "/Property/Card_Pa_Ch.aspx?CID=" + file + "&Seq=2", page = Site.Text(site.Get(path));
            StringAssert.Contains("value=\"正常\"", page);
            StringAssert.Contains("id=\"txtDescription\">\r\n</textarea>", page.Replace("\r\n", "\n").Replace("\n", "\r\n"));
            var fields = new NameValueCollection { { "txtState", "损坏" }, { "txtDescription", "封面破损" } };
            Assert.AreEqual("<Script>window.returnValue=" + file + ";window.close()</Script>", Site.Text(site.PostBack(path, page, "butSubmit", "确定", fields)));
            page = Site.Text(site.Get(path));
            StringAssert.Contains("value=\"损坏\"", page);
            StringAssert.Contains("封面破损</textarea>", page);
            StringAssert.Contains("value=\"正常\"", Site.Text(site.Get("/Property/Card_Pa_Ch.aspx?CID=" + file + "&Seq=1")));
        }
    }
}
