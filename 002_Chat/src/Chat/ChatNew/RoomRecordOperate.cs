/*
 * Turns a meeting's stored chat records into HTML fragments and DataTables, for paged viewing in
 * an "admin" or "general" view and for downloading all records or a date range. The public methods
 * forward to protected builders. These fetch rows through inherited db_ methods, choose the row
 * source by type ("all", "group" or "person"), and hand the table to one of the StringBuild_Record
 * routines, which fill ConstConfig templates row by row. The paged views keep the fetched table in
 * the session under a key made from the view and MID. Later pages reuse that table, and a
 * different type or filter passed for the same view and meeting has no effect until the session
 * entry is removed.
 */
using System;
using System.Web;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data.Odbc;

namespace Chat.ChatNew
{
    /// <summary>
    /// Holds no state of its own; record storage comes from the db_ methods of its base classes,
    /// and the paged views also depend on the current request's session.
    /// </summary>
    public class RoomRecordOperate : ChatRecord
    {
        public bool RecordAdd(MRecordInfo dbrecord)
        {
            // Returns the base insert's result unchanged; nothing is checked here.
            return db_RecordAdd(dbrecord);
        }

        //记录管理HTML
        public string GetRecord(MRecordInfo dbrecord,int pageindex, string type,string view)
        {
            // Renders zero-based page pageindex, 25 rows per page. type only matters when no table
            // is cached yet for this view and meeting.
            return SetView_Record(dbrecord,pageindex,type,view);
        }

        /// <summary>
        /// 记录管理HTML2
        /// </summary>
        /// <param name="dbrecord">记录实例</param>
        /// <param name="pageindex">页码</param>
        /// <param name="type">类型</param>
        /// <param name="view">视图</param>
        /// <param name="m1">左成员</param>
        /// <param name="m2">右成员</param>
        /// <param name="keyword">关键字</param>
        /// <param name="sdate">开始日期</param>
        /// <param name="edate">结束日期</param>
        /// <returns></returns>
        public string GetRecord2(MRecordInfo dbrecord, int pageindex, string type, string view,string m1,string m2,string keyword,string sdate,string edate)
        {
            // Works like GetRecord, but the member, keyword and date filters are passed to the
            // group and person queries. They are used only when the session holds no table for
            // this view and meeting.
            return SetView_Record2(dbrecord, pageindex, type, view, m1, m2, keyword, sdate, edate);
        }

        //下载整个记录
        public string AllRecordHTML(MRecordInfo dbrecord)
        {
            // Returns every record of the meeting, grouped under date headings, without paging or
            // the session cache.
            return SetView_AllRecord(dbrecord);
        }

        //下载该段记录
        public string AllRecordHTML(MRecordInfo dbrecord,string recordStartDate, string recordEndDate)
        {
            // The two dates are parsed with DateTime.Parse, so a string that cannot be parsed
            // throws a FormatException instead of returning an empty result.
            return SetView_AllRecord(dbrecord, recordStartDate, recordEndDate);
        }

        //记录删除
        public bool RecordDel(MRecordInfo dbrecord)
        {
            // Returns the base delete's result unchanged.
            return db_RecordDel(dbrecord);
        }

        //记录日期范围
        public string GetRecordDatescope(MRecordInfo dbrecord)
        {
            // Result is "last,first" as yyyy-MM-dd dates, or "0,0" when the meeting has no
            // records.
            return RecordDatescope(dbrecord);
        }

        //记录转化DataTable返回
        public DataTable DTRecord(MRecordInfo record, string type)
        {
            // Fetches fresh rows and does not read or write the session cache, unlike GetRecord.
            return DT_Record(record, type);
        }

        /// <summary>
        /// 记录转化DataTable返回
        /// </summary>
        /// <param name="record">记录实例</param>
        /// <param name="type">类型</param>
        /// <param name="m1">左成员</param>
        /// <param name="m2">右成员</param>
        /// <param name="keyword">关键字</param>
        /// <param name="sdate">开始日期</param>
        /// <param name="edate">结束日期</param>
        /// <returns></returns>
        public DataTable DTRecord2(MRecordInfo record, string type,string m1,string m2,string keyword,string sdate,string edate)
        {
            // With type "all" the filters are ignored and every record is returned.
            return DT_Record2(record, type, m1, m2, keyword, sdate, edate);
        }

        #region 构建视图方法

        //生成视图量:下载整个记录
        protected string SetView_AllRecord(MRecordInfo dbrecord)
        {
            // The empty table made here is replaced at once by the fetched one.
            DataTable record = new DataTable();
            record = db_GetAllRecord(dbrecord);
            StringBuilder sb = new StringBuilder();
            int indexEd = record.Rows.Count;
            // Renders rows 0 to Count-1 in table order. An empty table gives an empty string.
            StringBuild_Record5(sb, record, 0, indexEd);
            return sb.ToString();
        }

        //生成视图量:下载该段记录
        protected string SetView_AllRecord(MRecordInfo dbrecord,string recordStartDate,string recordEndDate)
        {
            DataTable record = new DataTable();
            record = db_GetAllRecord(dbrecord);
            StringBuilder sb = new StringBuilder();
            int indexEd = record.Rows.Count;
            // Fetches all records and leaves the date filtering to StringBuild_Record3. Rows
            // outside the inclusive day range are skipped during rendering, not in the query.
            StringBuild_Record3(sb, record, 0, indexEd, recordStartDate, recordEndDate);
            return sb.ToString();
        }

        //构建视图量:记录管理HTML2
        protected string SetView_Record2(MRecordInfo record, int pageindex, string type, string view, string m1, string m2, string keyword, string sdate, string edate)
        {
            DataTable tbrecord = new DataTable();
            // The key holds only the view and meeting number, not type or filters. An "admin" and
            // a "general" view of the same meeting are therefore cached separately, while two
            // filter sets for the same view share one entry.
            string key = "dtRecord_" + view + "_" + record.MID;
            // Needs a live HttpContext with session state enabled; outside a request
            // HttpContext.Current is null and this line throws.
            if (HttpContext.Current.Session[key] != null)
            {
                tbrecord = (DataTable)HttpContext.Current.Session[key];
            }
            else
            {
                // The fetched table is stored even when it has no rows, so an empty result is also
                // reused on later pages.
                tbrecord = DT_Record2(record, type,m1,m2,keyword,sdate,edate);
                HttpContext.Current.Session[key] = tbrecord;
            }
            StringBuilder sb = new StringBuilder();
            int indexEd = tbrecord.Rows.Count;
            // Page bounds: with 60 rows and pageindex 2, indexSt is 50 and pagesingle 75 is cut to
            // 60, so rows 50 to 59 are drawn. A page past the end draws nothing. A negative
            // pageindex makes the loop index a negative row and throws.
            int indexSt = 25 * pageindex;//起始位置
            int pagesingle = 25 * (pageindex + 1);
            if (pagesingle > indexEd)
            {
                pagesingle = indexEd;
            }
            // The page's rows are rendered newest first within each date, as traced in
            // StringBuild_Record.
            StringBuild_Record(sb, tbrecord, indexSt, pagesingle, view);//倒叙输出
            
            return sb.ToString();
        }

        //构建视图量:记录管理HTML
        protected string SetView_Record(MRecordInfo record, int pageindex, string type,string view)
        {
            DataTable tbrecord = new DataTable();
            // Same cache key as SetView_Record2, so both methods read and write one shared session
            // entry for a given view and meeting.
            string key = "dtRecord_"+view+"_"+record.MID;
            if (HttpContext.Current.Session[key] != null)
            {
                tbrecord = (DataTable)HttpContext.Current.Session[key];
            }
            else
            {
                // An unknown type yields an empty table, which is then cached.
                tbrecord = DT_Record(record, type);
                HttpContext.Current.Session[key] = tbrecord;
            }
            StringBuilder sb = new StringBuilder();
            int indexEd = tbrecord.Rows.Count;
            // 25 rows per page here too; the same bounds rules as SetView_Record2 apply.
            int indexSt = 25 * pageindex;//起始位置
            int pagesingle = 25 * (pageindex + 1);
            if (pagesingle > indexEd)
            {
                pagesingle = indexEd;
            }
            StringBuild_Record(sb, tbrecord, indexSt, pagesingle,view);//倒叙输出
            
            return sb.ToString();
        }

        //构造记录HTML
        protected void StringBuild_Record(StringBuilder sb, DataTable get, int indexSt, int indexEd, string view)
        {
            // Holds the date whose group was last emitted, so each run of rows with the same date
            // gets only one heading.
            string strCForOutDate = string.Empty;
            for (int i = indexSt; i < indexEd; i++)
            {
                if (get.Rows[i] != null)
                {
                    //记录创建日期
                    string strCreateDate = System.Convert.ToDateTime(get.Rows[i]["CreateDate"]).ToString("yyyy-MM-dd");
                    // True on the page's first row, and on any row whose date differs from the
                    // previous heading's date.
                    if (i == indexSt || (i != indexSt && strCForOutDate != strCreateDate))
                    {
                        strCForOutDate = strCreateDate;
                        string strTCreateDate = System.Convert.ToDateTime(get.Rows[i]["CreateDate"]).ToString("dd");
                        sb.Append(string.Format(ConstConfig.datetip, strCForOutDate, strTCreateDate));
                        // For each new date, scans the whole page backwards and emits every row
                        // with that date. For example, page rows dated D1, D1, D2 at indices 0 to
                        // 2 give heading D1, row 1, row 0, then heading D2, row 2. Rows of one
                        // date are expected to be contiguous; if a date reappears after another
                        // date, its heading and rows are emitted again.
                        for (int j = indexEd - 1; j >= indexSt; j--)
                        {
                            if (get.Rows[j] != null)
                            {
                                if (strCForOutDate == System.Convert.ToDateTime(get.Rows[j]["CreateDate"]).ToString("yyyy-MM-dd"))
                                {
                                    //msg
                                    DataRow drmsg = get.Rows[j];
                                    int strCRID = System.Convert.ToInt32(drmsg["CRID"]);
                                    string strMName = System.Convert.ToString(drmsg["MName"]);
                                    string strCName = HttpUtility.HtmlEncode(System.Convert.ToString(drmsg["SenderCName"]));
                                    string strTargetCName = HttpUtility.HtmlEncode(System.Convert.ToString(drmsg["TargetCName"]));
                                    string strCreateDate1 = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("HH:mm:ss");
                                    // A null Content is replaced by an empty byte array written
                                    // back into the row. When the table came from the session, the
                                    // change persists in the cached copy.
                                    if (drmsg["Content"] == System.DBNull.Value)
                                    {
                                        drmsg["Content"] = System.Text.Encoding.Default.GetBytes("");
                                    }
                                    string strContent = ChatUtility.GetContent(drmsg["Content"]);
                                    string strTCreateDate1 = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("dd");
                                    //构造 添加类名，点击div
                                    if (view == "admin")
                                    {
                                        // Convert.ToString of DBNull gives an empty string, so a
                                        // null MName counts as empty. Such rows with a target name
                                        // use the private-chat template; any other row shows its
                                        // content. A view other than "admin" or "general" emits no
                                        // rows, only date headings.
                                        if (strMName == string.Empty && strTargetCName != string.Empty)
                                        {
                                            sb.Append(string.Format(ConstConfig.declarePernsonChatSet, strCName, strTargetCName, strCreateDate1, strCRID, strTCreateDate1));
                                        }
                                        else
                                        {
                                            sb.Append(string.Format(ConstConfig.txtfmt, strCName, strCreateDate1, strContent, strCRID, strTCreateDate1));
                                        }
                                    }
                                    else if (view == "general")
                                    {
                                        if (strMName == string.Empty && strTargetCName != string.Empty)
                                        {
                                            sb.Append(string.Format(ConstConfig.declarePernsonChatSet2, strCName, strTargetCName, strCreateDate1, strCRID, strTCreateDate1));
                                        }
                                        else
                                        {
                                            sb.Append(string.Format(ConstConfig.txtfmt2, strCName, strCreateDate1, strContent, strCRID, strTCreateDate1));
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        //构建记录HTML2
        protected void StringBuild_Record2(StringBuilder sb, DataTable get, int indexSt, int indexEd, string view)
        {
            // Walks the range from the last row to the first. It writes a heading for the last
            // row's date first, and after each row it writes a heading for the next row to be
            // drawn whenever that row's date differs.
            for (int i = indexEd - 1; i >= indexSt; i--)
            {
                if (get.Rows[i] != null)
                {
                    //msg
                    DataRow drmsg = get.Rows[i];
                    int strCRID = System.Convert.ToInt32(drmsg["CRID"]);
                    string strMName = System.Convert.ToString(drmsg["MName"]);
                    string strCName = HttpUtility.HtmlEncode(System.Convert.ToString(drmsg["SenderCName"]));
                    string strTargetCName = HttpUtility.HtmlEncode(System.Convert.ToString(drmsg["TargetCName"]));
                    string strCreateDate1 = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("HH:mm:ss");
                    if (drmsg["Content"] == System.DBNull.Value)
                    {
                        drmsg["Content"] = System.Text.Encoding.Default.GetBytes("");
                    }
                    string strContent = ChatUtility.GetContent(drmsg["Content"]);
                    string strTCreateDate1 = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("dd");
                    // Only the first row drawn, at index indexEd-1, opens with a date heading
                    // here; later headings come from the check after each row.
                    if (i == indexEd - 1)
                    {
                        string strCreateDate0 = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("yyyy-MM-dd");
                        sb.Append(string.Format(ConstConfig.datetip, strCreateDate0, strTCreateDate1));//日期，设定为日期间距，设定为一次性加载
                    }
                    //构造 添加类名，点击div
                    if (view == "admin")
                    {
                        if (strMName == string.Empty && strTargetCName != string.Empty)
                        {
                            sb.Append(string.Format(ConstConfig.declarePernsonChatSet, strCName, strTargetCName, strCreateDate1, strCRID, strTCreateDate1));
                        }
                        else
                        {
                            // The last row drawn, at index indexSt, uses the txtfmt3 or txtfmt4
                            // template instead of the usual one; private-chat rows are unaffected.
                            if (i == indexSt)
                            {
                                sb.Append(string.Format(ConstConfig.txtfmt3, strCName, strCreateDate1, strContent, strCRID, strTCreateDate1));
                            }
                            else
                            {
                                sb.Append(string.Format(ConstConfig.txtfmt, strCName, strCreateDate1, strContent, strCRID, strTCreateDate1));
                            }
                        }
                    }
                    else if (view == "general")
                    {
                        if (strMName == string.Empty && strTargetCName != string.Empty)
                        {
                            sb.Append(string.Format(ConstConfig.declarePernsonChatSet2, strCName, strTargetCName, strCreateDate1, strCRID, strTCreateDate1));
                        }
                        else
                        {
                            if (i == indexSt)
                            {
                                sb.Append(string.Format(ConstConfig.txtfmt4, strCName, strCreateDate1, strContent, strCRID, strTCreateDate1));
                            }
                            else
                            {
                                sb.Append(string.Format(ConstConfig.txtfmt2, strCName, strCreateDate1, strContent, strCRID, strTCreateDate1));
                            }
                        }
                    }
                    // Looks one row ahead in drawing order, at i-1. With rows dated D1, D2, D2 at
                    // indices 0 to 2, the output is heading D2, row 2, row 1, heading D1, row 0.
                    if (i != indexSt)
                    {
                        DataRow drdate = get.Rows[i - 1];
                        string strCreateDate = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("yyyy-MM-dd");
                        string strCreateDate2 = System.Convert.ToDateTime(drdate["CreateDate"]).ToString("yyyy-MM-dd");
                        string strTCreateDate2 = System.Convert.ToDateTime(drdate["CreateDate"]).ToString("dd");
                        if (strCreateDate != strCreateDate2)
                        {
                            sb.Append(string.Format(ConstConfig.datetip, strCreateDate2, strTCreateDate2));
                        }
                    }
                }

            }
        }

        //构建记录HTML3
        protected void StringBuild_Record3(StringBuilder sb, DataTable get, int indexSt, int indexEd, string recordStartDate, string recordEndDate)
        {
            // Like StringBuild_Record, but uses the plain dateHTML heading and has no view or
            // click data, and it keeps only rows inside the date range.
            string strCForOutDate = string.Empty;
            for (int i = indexSt; i < indexEd; i++)
            {
                if (get.Rows[i] != null)
                {
                    //记录创建日期
                    string strCreateDate = System.Convert.ToDateTime(get.Rows[i]["CreateDate"]).ToString("yyyy-MM-dd");
                    // The row's date is cut to yyyy-MM-dd before parsing, so the comparison works
                    // by whole days and both bounds are inclusive. The start and end strings are
                    // parsed again on every row.
                    if (DateTime.Parse(recordStartDate) <= DateTime.Parse(strCreateDate) && DateTime.Parse(recordEndDate) >= DateTime.Parse(strCreateDate))
                    {
                        if (strCForOutDate == string.Empty || (strCForOutDate != string.Empty && strCForOutDate != strCreateDate))
                        {
                            strCForOutDate = strCreateDate;
                            sb.Append(string.Format(ConstConfig.dateHTML, strCForOutDate));
                            // The inner scan needs no range check, because it only takes rows that
                            // share the date of a row already found in range.
                            for (int j = indexEd - 1; j >= indexSt; j--)
                            {
                                if (get.Rows[j] != null)
                                {
                                    if (strCForOutDate == System.Convert.ToDateTime(get.Rows[j]["CreateDate"]).ToString("yyyy-MM-dd"))
                                    {
                                        //msg
                                        DataRow drmsg = get.Rows[j];
                                        string strMName = System.Convert.ToString(drmsg["MName"]);
                                        string strCName = HttpUtility.HtmlEncode(System.Convert.ToString(drmsg["SenderCName"]));
                                        string strTargetCName = HttpUtility.HtmlEncode(System.Convert.ToString(drmsg["TargetCName"]));
                                        string strCreateDate1 = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("HH:mm:ss");
                                        if (drmsg["Content"] == System.DBNull.Value)
                                        {
                                            drmsg["Content"] = System.Text.Encoding.Default.GetBytes("");
                                        }
                                        string strContent = ChatUtility.GetContent(drmsg["Content"]);
                                        if (strMName == string.Empty && strTargetCName != string.Empty)
                                        {
                                            sb.Append(string.Format(ConstConfig.declarePernsonChatSet3, strCName, strTargetCName, strCreateDate1));
                                        }
                                        else
                                        {
                                            sb.Append(string.Format(ConstConfig.txtfmtHTML, strCName, strCreateDate1, strContent));
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        //构建记录HTML4
        protected void StringBuild_Record4(StringBuilder sb, DataTable get, int indexSt, int indexEd, string recordStartDate, string recordEndDate)
        {
            // Walks the range in table order, keeping rows inside the inclusive date range. Date
            // headings are placed by looking one row ahead, not by grouping.
            for (int i = indexSt; i < indexEd; i++)
            {
                DataRow drmsg = get.Rows[i];
                string strCreateDate = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("yyyy-MM-dd");
                if (DateTime.Parse(recordStartDate) <= DateTime.Parse(strCreateDate) && DateTime.Parse(recordEndDate) >= DateTime.Parse(strCreateDate))
                {
                    string strMName = System.Convert.ToString(drmsg["MName"]);
                    string strCName = HttpUtility.HtmlEncode(System.Convert.ToString(drmsg["SenderCName"]));
                    string strTargetCName = HttpUtility.HtmlEncode(System.Convert.ToString(drmsg["TargetCName"]));
                    string strCreateDate1 = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("HH:mm:ss");
                    if (drmsg["Content"] == System.DBNull.Value)
                    {
                        drmsg["Content"] = System.Text.Encoding.Default.GetBytes("");
                    }
                    string strContent = ChatUtility.GetContent(drmsg["Content"]);
                    string strCreateDate2 = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("yyyy-MM-dd");
                    // Writes the first heading either at row 0 or at the first in-range row. The
                    // latter holds only when the caller passes an empty builder.
                    if (i == 0 || sb.Length == 0)//倒叙需要用sb.Length，升序用i
                    {
                        sb.Append(string.Format(ConstConfig.dateHTML, strCreateDate2));
                    }
                    if (strMName == string.Empty && strTargetCName != string.Empty)
                    {
                        sb.Append(string.Format(ConstConfig.declarePernsonChatSet3, strCName, strTargetCName, strCreateDate1));
                    }
                    else
                    {
                        sb.Append(string.Format(ConstConfig.txtfmtHTML, strCName, strCreateDate1, strContent));
                    }
                    //倒叙从indexEd-1到indexSt，反之一样
                    if (i != indexEd - 1)
                    {
                        // With rows dated D1, D1, D2, D5 and range D1 to D2: heading D1, rows 0
                        // and 1, heading D2, row 2. Row 3's D5 is past the end, so no heading is
                        // added and row 3 itself is skipped.
                        DataRow drdate = get.Rows[i + 1];
                        string strCreateDate3 = System.Convert.ToDateTime(drdate["CreateDate"]).ToString("yyyy-MM-dd");
                        if (strCreateDate2 != strCreateDate3 && DateTime.Parse(strCreateDate3) <= DateTime.Parse(recordEndDate))//正序时修改判断的条件
                        {
                            sb.Append(string.Format(ConstConfig.dateHTML, strCreateDate3));
                        }
                    }
                }
            }
        }

        //构建记录HTML5
        protected void StringBuild_Record5(StringBuilder sb, DataTable get, int indexSt, int indexEd)
        {
            // Renders every row in the range in table order, with no date filter and no
            // private-chat template.
            for (int i = indexSt; i < indexEd; i++)
            {
                DataRow drmsg = get.Rows[i];
                string strCName = HttpUtility.HtmlEncode(System.Convert.ToString(drmsg["SenderCName"]));
                string strCreateDate = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("HH:mm:ss");
                if (drmsg["Content"] == System.DBNull.Value)
                {
                    drmsg["Content"] = System.Text.Encoding.Default.GetBytes("");
                }
                string strContent = ChatUtility.GetContent(drmsg["Content"]);
                string strCreateDate1 = System.Convert.ToDateTime(drmsg["CreateDate"]).ToString("yyyy-MM-dd");
                // The opening heading depends on i being 0, so a range starting above 0 gets no
                // heading before its first row.
                if (i == 0)
                {
                    sb.Append(string.Format(ConstConfig.dateHTML, strCreateDate1));
                }
                sb.Append(string.Format(ConstConfig.txtfmtHTML, strCName, strCreateDate, strContent));
                // Adds a heading for the next row's date when it changes. For example, D1, D2
                // gives heading D1, row 0, heading D2, row 1.
                if (i != indexEd - 1)
                {
                    DataRow drdate = get.Rows[i + 1];
                    string strCreateDate2 = System.Convert.ToDateTime(drdate["CreateDate"]).ToString("yyyy-MM-dd");
                    if (strCreateDate1 != strCreateDate2)
                    {
                        sb.Append(string.Format(ConstConfig.dateHTML, strCreateDate2));
                    }
                }
            }
        }
        #endregion

        #region 数据

        //记录转化DataTable返回
        protected DataTable DT_Record(MRecordInfo record, string type)
        {
            DataTable tbrecord = new DataTable();
            // Picks the row source by type. Any other value, including null, returns a new table
            // with no rows or columns.
            switch (type)
            {
                case "all":
                    tbrecord = db_GetAllRecord(record);
                    break;
                case "group":
                    tbrecord = db_GetGroupRecord(record);
                    break;
                case "person":
                    tbrecord = db_GetPersonRecord(record);
                    break;
                default:
                    break;
            }
            return tbrecord;
        }

        //记录转化DataTable返回2
        protected DataTable DT_Record2(MRecordInfo record, string type, string m1, string m2, string keyword, string sdate, string edate)
        {
            DataTable tbrecord = new DataTable();
            // Only "group" and "person" receive the filters; "all" uses the same query as
            // DT_Record.
            switch (type)
            {
                case "all":
                    tbrecord = db_GetAllRecord(record);
                    break;
                case "group":
                    tbrecord = db_GetGroupRecord2(record, m1, m2, keyword, sdate, edate);
                    break;
                case "person":
                    tbrecord = db_GetPersonRecord2(record, m1, m2, keyword, sdate, edate);
                    break;
                default:
                    break;
            }
            return tbrecord;
        }

        //获取记录范围
        protected string RecordDatescope(MRecordInfo dbrecord)
        {
            DataTable tbrecord = new DataTable();
            tbrecord = db_GetAllRecord(dbrecord);
            // "0,0" is returned as-is when the meeting has no records.
            string strRecorddatescope = "0,0";
            if (tbrecord.Rows.Count > 0)
            {
                int indexEd = tbrecord.Rows.Count - 1;
                string strRecordDateEnd = System.Convert.ToDateTime(tbrecord.Rows[indexEd]["CreateDate"]).ToString("yyyy-MM-dd");
                string strRecordDateBegin = System.Convert.ToDateTime(tbrecord.Rows[0]["CreateDate"]).ToString("yyyy-MM-dd");
                // The last row's date comes first. With table order D1 to D9 the result is
                // "D9,D1", which holds only if the query returns rows in ascending date order.
                strRecorddatescope = strRecordDateEnd+","+strRecordDateBegin;
            }
            return strRecorddatescope;
        }

        #endregion
    }
}
