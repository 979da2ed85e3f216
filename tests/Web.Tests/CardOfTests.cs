using System;
using System.Collections.Specialized;
using System.Data.SqlClient;
using NUnit.Framework;
using ZaltaTro;

namespace Web.Tests
{
    /// <summary>301 Property/Card_OF.aspx?CID=&amp;RIG=, the 附加属性 tab of an entry's card (217): its extra fields' values, and a template's fields copied in (CopyOf).</summary>
    [TestFixture]
    public class CardOfTests
    {
        [Test]
        public void ValuesSavedAreReadBackAndATimeThatIsNoneIsLeftEmpty()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Entry("合同号", "1", "HT-1", "签订时间", "4", "", "金额", "0", "1234.5");
            StringAssert.Contains("lang=\"Card_OF.aspx?CID=" + cid + "&amp;RIG=True\"", Site.Text(site.Get("/Property/mireMexCards.aspx?ItemID=" + cid)));
            string tab = "/Property/Card_OF.aspx?CID=" + cid + "&RIG=True";
            string page = Site.Text(site.Get(tab));
            StringAssert.Contains(">合同号</span>", page);
            StringAssert.Contains("value=\"HT-1\"", page);
            StringAssert.Contains("href=\"javascript:SetRight(0)\"", page);
            StringAssert.Contains("value=\"1,234.50\"", page);
            // The amount goes back as shown.
            var fields = new NameValueCollection { { "OFM_0", "HT-2" }, { "OFM_1", "下午" }, { "OFM_2", "1,234.50" } };
            StringAssert.Contains("<Script>window.parent.isClose++</Script>", Site.Text(site.PostBack(tab, page, "tType", "Save", fields)));
            page = Site.Text(site.Get(tab));
            StringAssert.Contains("value=\"HT-2\"", page);
            StringAssert.DoesNotContain("下午", page);
            StringAssert.Contains("value=\"1,234.50\"", page);
        }

        [Test]
        public void AFieldTheUserMayOnlyReadKeepsItsValueWhenHeSaves()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Entry("合同号", "1", "HT-1", "项目名称", "1", "甲");
            // 286's 添加 gives the first field's right 0 (只读): the page shows it disabled, so the browser posts it not.
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            new ClTo_Q.Cls_QtRightInfo { OperationUid = Data.Admin, Password = Data.Hash("admin"), Para = "OtAdd", CID = cid, Sequence = 0, UID = Data.Admin, RID = 0 }.QtRightInfo(ref cn);
            cn.Dispose();
            string tab = "/Property/Card_OF.aspx?CID=" + cid + "&RIG=True";
            string page = Site.Text(site.Get(tab));
            StringAssert.IsMatch("<input(?=[^>]*value=\"HT-1\")[^>]*lang=\"0\"", page);
            site.PostBack(tab, page, "tType", "Save", new NameValueCollection { { "OFM_1", "乙" } }).Close();
            page = Site.Text(site.Get(tab));
            StringAssert.Contains("value=\"HT-1\"", page);
            StringAssert.Contains("value=\"乙\"", page);
        }

        [Test]
        public void ATemplatesFieldsAreCopiedIn()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Entry("合同号", "1", "HT-1");
            long template = Entry("项目名称", "1", "默认项目");
            string tab = "/Property/Card_OF.aspx?CID=" + cid;
            string page = Site.Text(site.PostBack(tab, Site.Text(site.Get(tab)), "tType", "CopyOf", new NameValueCollection { { "FromID", template.ToString() } }));
            StringAssert.Contains(">项目名称</span>", page);
            StringAssert.DoesNotContain("合同号", Site.Text(site.Get(tab)));
        }

        /// <summary>A new category with the extra fields given (name, kind, value ...), made as 234's field list saves them; gives its ID.</summary>
        public static long Entry(params string[] fields)
        {
            long cid = Convert.ToInt64(Data.AddCategory(0, "附加" + Guid.NewGuid().ToString("N").Substring(0, 6), null).Rows[0]["ID"]);
            var cn = new SqlConnection("Data Source=127.0.0.1,1433;uid=sa;pwd=sa;Initial Catalog=quatatix");
            cn.Open();
            for (int i = 0; i < fields.Length; i += 3)
            {
                var add = new ClTo_U.Cls_UpdateOtherField { OperationUid = Data.Admin, Password = Data.Hash("admin"), CID = cid, Sequence = (short)(i / 3), OldSequence = -1, Name = fields[i], OfType = fields[i + 1], SubItems = "", Value = fields[i + 2] };
                Assert.AreEqual(1, add.UpdateOtherField(ref cn));
            }
            cn.Dispose();
            return cid;
        }
    }
}
