/*
 * Reads and writes chat message records through one private helper. The helper maps an action name
 * onto a library request object, runs it on a fresh connection and closes that connection. Adding
 * writes the new record's ID and time back into the passed object, and deleting reports success by
 * row count. The query methods first write a filter-and-order clause into record.Description and
 * then ask for "GETTJ". The two "2" variants also filter the fetched rows in memory by names,
 * keyword and date range, keeping the newest-first CRID order.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using System.Data;
using Chat.ChatCls;
using GARRAVEX.UserConn;

namespace Chat.ChatNew
{
    /// <summary>
    /// 即时通讯聊天记录类
    ///
    /// </summary>
    public class ChatRecord
    {
        /// <summary>
        /// 记录信息调用
        /// </summary>
        /// <param name="record"></param>
        /// <param name="action"></param>
        /// <returns></returns>
        private DataTable MRecordInfo(MRecordInfo record, string action)
        {
            SqlConnection dbcon = new SqlConnection();
            dbcon = ChatUtility.GetDbcon();
            ZaltaTro.ClTo_M.Cls_MRecordInfo MRecordInfo = new ZaltaTro.ClTo_M.Cls_MRecordInfo();
            // Each action copies only the fields it needs. The action strings match
            // case-sensitively, so "Add", "Get", "GETTJ" and "Del" are the only values that set
            // anything.
            switch (action)
            {
                case "Add":
                    MRecordInfo.MID = record.MID;
                    MRecordInfo.MName = record.MName;
                    MRecordInfo.SenderUID = record.SenderUID;
                    MRecordInfo.TargetUID = record.TargetUID;
                    // New records always get an ".html" suffix, whatever Suffix the caller set.
                    MRecordInfo.Suffix = ".html";
                    MRecordInfo.Action = "ADD";
                    break;

                case "Get":
                    MRecordInfo.CRID = record.CRID;
                    MRecordInfo.MID = record.MID;
                    MRecordInfo.MName = record.MName;
                    MRecordInfo.SenderUID = record.SenderUID;
                    MRecordInfo.TargetUID = record.TargetUID;
                    MRecordInfo.Suffix = record.Suffix;
                    MRecordInfo.Action = "GET";
                    break;

                case "GETTJ":
                    MRecordInfo.Description = record.Description;
                    MRecordInfo.Action = "GETTJ";
                    break;

                case "Del":
                    MRecordInfo.CRID = record.CRID;
                    MRecordInfo.Action = "DEL";
                    break;
            }
            // The connection goes to the library call by reference and is closed here once the
            // table comes back.
            DataTable dt = MRecordInfo.MRecordInfo(ref dbcon);
            dbcon.Close();
            return dt;
        }
        /// <summary>
        /// 保存气泡聊天消息记录
        /// </summary>
        /// <param name="record"></param>
        /// <returns></returns>
        protected bool db_RecordAdd(MRecordInfo record)
        {
            DataTable dt = MRecordInfo(record, "Add");
            // A null or empty result counts as failure. On success, the first row's CRID and
            // CreateDate are written back into the caller's record object, so the caller sees the
            // stored ID and time.
            if (dt != null && dt.Rows.Count > 0)
            {
                DataRow dr = dt.Rows[0];
                record.CRID = Convert.ToInt64(dr["CRID"]);
                record.CreateDate = Convert.ToDateTime(dr["CreateDate"]).ToString("yyy-MM-dd HH:mm:ss");
                return true;
            }
            else
                return false;
        }
        /// <summary>
        /// 删除气泡聊天消息记录
        /// </summary>
        /// <param name="record"></param>
        /// <returns></returns>
        protected bool db_RecordDel(MRecordInfo record)
        {
            // Success means the delete call returned at least one row; a null result or an empty
            // table gives false.
            DataTable dt = MRecordInfo(record, "Del");
            if (dt != null && dt.Rows.Count > 0)
            {
                return true;
            }
            else
                return false;
        }
        /// <summary>
        /// 返回表格数据
        /// </summary>
        /// <param name="record"></param>
        /// <returns></returns>
        protected DataTable db_GetAllRecord(MRecordInfo record)
        {
            DataTable dtRecord = MRecordInfo(record, "Get");
            // A null result is replaced by a new table. The rows are then re-sorted newest first
            // by CRID through the default view and copied out with ToTable.
            if (dtRecord == null)
                dtRecord = new DataTable();
            DataView dv = new DataView();
            dv = dtRecord.DefaultView;
            dv.Sort = "CRID DESC";
            dtRecord = dv.ToTable();
            return dtRecord;
        }

        /// <summary>
        /// 获取群组消息
        /// </summary>
        /// <param name="record"></param>
        /// <returns></returns>
        protected DataTable db_GetGroupRecord(MRecordInfo record)
        {
            // Overwrites the caller's Description with a clause that selects this MID's records
            // with TargetUID 0, newest first.
            record.Description = "MID=" + record.MID + " and TargetUID=0 order by CRID desc";
            DataTable dtRecord = MRecordInfo(record, "GETTJ");
            if (dtRecord == null)
                dtRecord = new DataTable();
            return dtRecord;
        }

        protected DataTable db_GetGroupRecord2(MRecordInfo record,string m1, string m2, string keyword, string sdate, string edate)
        {
            record.Description = "MID=" + record.MID + " and TargetUID=0 order by CRID desc";
            DataTable dtRecord = MRecordInfo(record, "GETTJ");

            if (dtRecord == null)
                dtRecord = new DataTable();

            // Copy and then Clear keeps the fetched table's column schema with no rows, so
            // matching rows can be imported with the same layout.
            DataTable dtCopy = new DataTable();
            dtCopy = dtRecord.Copy();
            dtCopy.Clear();
        
            foreach (DataRow row in dtRecord.Rows)
            {
                // Dates are cut to the day, so a message at any time on the edate day passes the
                // end check when edate holds only a date. DateTime.Parse throws on an sdate or
                // edate it cannot read.
                string createDate = Convert.ToDateTime(row["CreateDate"]).ToString("yyyy-MM-dd");
              
                string content = ChatUtility.GetContent(row["Content"]);
               
                string senderCName = Convert.ToString(row["SenderCName"]);

                bool bm1=true,bm2=true,bkeyword=true,bsdate=true,bedate=true;

                // Each flag stays true unless its filter is non-empty and the row fails it; the
                // keyword check uses a case-sensitive Contains.
                if (m1 != string.Empty && senderCName != m1)
                    bm1 = false;

                if (m2 != string.Empty && senderCName != m2)
                    bm2 = false;

                if (keyword != string.Empty && !content.Contains(keyword))
                    bkeyword = false;

                if (sdate != string.Empty && System.DateTime.Parse(createDate) < System.DateTime.Parse(sdate))
                    bsdate = false;

                if (edate != string.Empty && System.DateTime.Parse(createDate) > System.DateTime.Parse(edate))
                    bedate = false;

                // With no names given, only keyword and dates decide. Otherwise the sender must
                // also equal whichever of m1 or m2 is set. Example: m1 "A" with m2 "" keeps only
                // rows sent by A; m1 "A" with m2 "B" keeps rows sent by either.
                if (m1 == string.Empty && m2==string.Empty && bkeyword != false && bsdate != false && bedate != false)
                    dtCopy.ImportRow(row);
                else if ((m1 != string.Empty) && bm1 != false && bkeyword != false && bsdate != false && bedate != false || (m2 != string.Empty) && bm2 != false && bkeyword != false && bsdate != false && bedate != false )
                    dtCopy.ImportRow(row);
                


            }
            return dtCopy;
        }

        /// <summary>
        /// 两人聊天调用
        /// </summary>
        /// <param name="record"></param>
        /// <returns></returns>
        protected DataTable db_GetPersonRecord(MRecordInfo record)
        {
            // Matches messages in both directions between Member1 and Member2 within this MID. SQL
            // AND binds tighter than OR, so each direction forms one group. Example: Member1 5 and
            // Member2 7 give TargetUID=5 and SenderUID=7, or TargetUID=7 and SenderUID=5.
            record.Description = "MID=" + record.MID + " and TargetUID=" + Convert.ToInt32(record.Member1) + " and SenderUID=" + Convert.ToInt32(record.Member2) + " or MID=" + record.MID + " and TargetUID=" + Convert.ToInt32(record.Member2) + " and SenderUID=" + Convert.ToInt32(record.Member1) + " order by CRID desc";
            DataTable dtRecord = MRecordInfo(record, "GETTJ");
            if (dtRecord == null)
                dtRecord = new DataTable();
            return dtRecord;
        }

        protected DataTable db_GetPersonRecord2(MRecordInfo record, string m1,string m2, string keyword, string sdate, string edate)
        {
            // Fetches every person-to-person record (TargetUID not 0) for this MID; the name
            // arguments narrow it in memory.
            record.Description = "MID=" + record.MID  + " and TargetUID<>0 order by CRID desc";
            DataTable dtRecord = MRecordInfo(record, "GETTJ");
            if (dtRecord == null)
                dtRecord = new DataTable();

            DataTable dtCopy = new DataTable();
            dtCopy = dtRecord.Copy();
            dtCopy.Clear();

            foreach (DataRow row in dtRecord.Rows)
            {
                string createDate = Convert.ToDateTime(row["CreateDate"]).ToString("yyyy-MM-dd");

                string content = ChatUtility.GetContent(row["Content"]);

                string senderCName = Convert.ToString(row["SenderCName"]);

                string targetCName = Convert.ToString(row["TargetCName"]);

                bool bm1 = true, bm2 = true, bkeyword = true, bsdate = true, bedate = true;

                // A set name passes when it is either the sender or the target of the row.
                if (m1 != string.Empty && (senderCName != m1 && targetCName!=m1))
                    bm1 = false;

                if (m2 != string.Empty && (targetCName != m2 && senderCName != m2))
                    bm2 = false;

                if (keyword != string.Empty && !content.Contains(keyword))
                    bkeyword = false;

                if (sdate != string.Empty && System.DateTime.Parse(createDate) < System.DateTime.Parse(sdate))
                    bsdate = false;

                if (edate != string.Empty && System.DateTime.Parse(createDate) > System.DateTime.Parse(edate))
                    bedate = false;

                // Every filter must pass. So m1 "A" with m2 "B" keeps only rows where both A and B
                // appear as sender or target, such as A to B or B to A.
                if(bm1)
                    if(bm2)
                        if(bkeyword)
                            if(bsdate)
                                if(bedate)
                                    dtCopy.ImportRow(row);

            }
            return dtCopy;
        }
    }
}
