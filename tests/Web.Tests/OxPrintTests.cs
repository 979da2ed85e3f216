using System;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>047 PropertyTest/oX_Print.aspx?CID=&amp;TP=&amp;TM=..., the print of 226's statistics (its 打印).</summary>
    [TestFixture]
    public class OxPrintTests
    {
        [Test]
        public void PrintsTheFoldersBySecurityLevelAndYear()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Convert.ToInt64(Data.AddCategory(0, "打印统计", "").Rows[0]["ID"]);
            Data.AddCategory(cid, "案卷1", "", suffix: "#Folder");
            Data.AddCategory(cid, "案卷2", "", suffix: "#Folder");
            StringAssert.Contains("onclick=\"PrintTotal()\"", Site.Text(site.Get("/Property/tjxinxi.aspx?CID=" + cid)));
            string page = Site.Text(site.Get("/PropertyTest/oX_Print.aspx?CID=" + cid + "&TP=RadioButton2&TM=RadioButton4&TextBox1=&Text2=&Text3="));
            StringAssert.Contains("案卷统计-按密级分年度统计结果", page);
            StringAssert.Contains("路径：", page);
            StringAssert.IsMatch("<td>" + DateTime.Now.Year + "</td><td>公开</td><td>2</td>", page);
        }

        [Test]
        public void AWrongDateIsRefused()
        {
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/PropertyTest/oX_Print.aspx?CID=1&TP=RadioButton1&TM=RadioButton5&TextBox1=admin&Text2=2020-13-45&Text3=2021-1-1"));
            StringAssert.Contains("alert(\"输入的日期格式不正确!\")", page);
            StringAssert.DoesNotContain("id=\"DataGrid1\"", page);
        }
    }
}
