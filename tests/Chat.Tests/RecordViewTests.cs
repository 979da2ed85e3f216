using System;
using System.Data;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Chat.ChatNew;
using NUnit.Framework;

namespace Chat.Tests
{
    /// <summary>
    /// The meeting record view of the chat server page: the room's records, newest first as the
    /// database gives them, shown 25 to a page under one date line per day, each day oldest first.
    /// </summary>
    [TestFixture]
    public class RecordViewTests
    {
        [SetUp]
        public void Begin()
        {
            WebRequest.Begin("Server.aspx", "");
        }

        [TearDown]
        public void End()
        {
            WebRequest.End();
        }

        // 27 records of meeting 5, CRID 100 down to 74: ten on 2 May, the rest on 1 May.
        private static DataTable Records()
        {
            DataTable t = new DataTable();
            t.Columns.Add("CRID", typeof(long));
            t.Columns.Add("MName", typeof(string));
            t.Columns.Add("SenderCName", typeof(string));
            t.Columns.Add("TargetCName", typeof(string));
            t.Columns.Add("CreateDate", typeof(DateTime));
            t.Columns.Add("Content", typeof(byte[]));
            for (int i = 0; i < 27; i++)
            {
                DateTime at = (i < 10 ? new DateTime(2024, 5, 2, 18, 0, 0) : new DateTime(2024, 5, 1, 18, 0, 0)).AddMinutes(-i);
                t.Rows.Add(100L - i, "例会", "张三", "", at, Encoding.GetEncoding("GB2312").GetBytes("第" + (100 - i) + "条"));
            }
            return t;
        }

        private static string[] Items(string html)
        {
            return Regex.Matches(html, "<div id=(\\d+) class=\"(\\w+)\"").Cast<Match>()
                .Select(m => (m.Groups[2].Value == "div_datetip" ? "day" : "") + m.Groups[1].Value).ToArray();
        }

        private static string Page(int page, string view)
        {
            System.Web.HttpContext.Current.Session["dtRecord_" + view + "_5"] = Records();
            return new RoomRecordOperate().GetRecord(new MRecordInfo { MID = 5 }, page, "all", view);
        }

        [Test]
        public void GetRecord_PagesOf25_GroupedByDayOldestFirst()
        {
            string first = Page(0, "admin");
            string[] expected = new[] { "day02" }.Concat(Enumerable.Range(91, 10).Select(n => n.ToString()))
                .Concat(new[] { "day01" }).Concat(Enumerable.Range(76, 15).Select(n => n.ToString())).ToArray();
            CollectionAssert.AreEqual(expected, Items(first));
            StringAssert.Contains("日期：2024-05-02", first);
            StringAssert.Contains("<input type=checkbox />【张三】17:51:00<br><div style=\"padding-left:30px;\">第91条</div>", first);

            CollectionAssert.AreEqual(new[] { "day01", "74", "75" }, Items(Page(1, "admin")));
        }

        [Test]
        public void GetRecord_GeneralViewHasNoCheckboxes_RequestsShowBothNames()
        {
            DataTable t = Records();
            t.Rows[0]["MName"] = "";
            t.Rows[0]["TargetCName"] = "<李四>";
            System.Web.HttpContext.Current.Session["dtRecord_general_5"] = t;

            string html = new RoomRecordOperate().GetRecord(new MRecordInfo { MID = 5 }, 0, "all", "general");

            StringAssert.DoesNotContain("checkbox", html);
            StringAssert.Contains("class=\"clickoutdiv_g\" name=02 onclick=\"click_div_g(this)\">【张三】对【&lt;李四&gt;】发起对话请求&nbsp;&nbsp;18:00:00</div>", html);
        }
    }
}
