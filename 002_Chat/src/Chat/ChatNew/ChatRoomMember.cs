/*
 * Wraps chat-room membership records. ChatRoomMember turns a member object and an action name into
 * a request on Cls_MMembersInfo, runs it on a connection from ChatUtility.GetDbcon, and hands back
 * the resulting DataTable. Its protected db_ methods read that table as a success flag, a single
 * member, a view or an HTML fragment, and RoomMemberOperate exposes them as public calls. The
 * MMembersInfo object carries state between steps: several methods write database values back into
 * it, and deletion looks up a record ID before sending the delete.
 */
using System;
using System.Data;
using System.Collections;
using System.Web;
using System.Data.SqlClient;

using System.Text;

using GARRAVEX.UserConn;
using GARRAVEX.Catalog;

using static ZaltaTro.ClToMod;
using static ZaltaTro.ClTo_E;
using static ZaltaTro.ClTo_M;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_I;
using static ZaltaTro.ClTo_D;
using static ZaltaTro.ClTo_H;
using static ZaltaTro.ClTo_R;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClTo_O;
using System.Data.Sql;

namespace Chat.ChatNew
{
    /// <summary>
    /// Base class for the database side. It has no fields, so each call takes its own connection
    /// from ChatUtility.GetDbcon and closes it, except the SetOutline2 path, which uses the
    /// caller's connection.
    /// </summary>
    public class ChatRoomMember
    {
        /// <summary>
        /// Copies from member only the fields a given action needs, then sets the request's Action
        /// code. Add, Del and Get send upper-case codes, while Online1, Online0, GetOnline and
        /// Update keep their mixed case. Any action name outside these seven assigns no fields and
        /// no Action before the request runs.
        /// </summary>
        private DataTable MMembersInfo(MMembersInfo member, string action)
        {
            SqlConnection dbcon = new SqlConnection();
            dbcon = ChatUtility.GetDbcon();
            Cls_MMembersInfo mclass = new Cls_MMembersInfo();
            switch (action)
            {
                case "Add":
                    {
                        mclass.MID = member.MID;
                        mclass.Sequence = member.Sequence;
                        mclass.MUID = member.MUID;
                        mclass.Description = member.Description;
                        mclass.Action = "ADD";
                        break;
                    }
                case "Online1":
                    {
                        mclass.MUID = member.MUID;
                        mclass.MID = member.MID;
                        mclass.Action = "Online1";
                        break;
                    }
                case "Online0":
                    {
                        mclass.MUID = member.MUID;
                        mclass.MID = member.MID;
                        mclass.Action = "Online0";
                        break;
                    }
                case "Del":
                    {
                        mclass.ID = member.ID;
                        mclass.Action = "DEL";
                        break;
                    }
                case "GetOnline":
                    {
                        mclass.MID = member.MID;
                        mclass.Action = "GetOnline";
                        break;
                    }
                case "Get":
                    {
                        mclass.ID = member.ID;
                        mclass.MID = member.MID;
                        mclass.Sequence = member.Sequence;
                        mclass.MUID = member.MUID;
                        mclass.Description = member.Description;
                        mclass.Action = "GET";
                        break;
                    }
                case "Update":
                    {
                        mclass.ID = member.ID;
                        mclass.MID = member.MID;
                        mclass.Sequence = member.Sequence;
                        mclass.MUID = member.MUID;
                        mclass.Description = member.Description;
                        mclass.Action = "Update";
                        break;
                    }
            }
            // The connection is closed as soon as the request returns, so the returned table is
            // the only result callers get.
            DataTable dt = mclass.MMembersInfo(dbcon);
            dbcon.Close();
            return dt;
        }

        //使用传入的连接将成员设为下线
        private DataTable MMembersInfo_outline(MMembersInfo member,SqlConnection dbcon)
        {
            Cls_MMembersInfo mclass = new Cls_MMembersInfo();
            mclass.MUID = member.MUID;
            mclass.MID = member.MID;
            mclass.Action = "Online0";
            DataTable dt = mclass.MMembersInfo(dbcon);
            dbcon.Close();
            return dt;
        }

        /// <summary>
        /// Reports success only when the request returns a non-null table with at least one row.
        /// db_SetOutline, db_SetOutline2, db_Add and db_Del use the same test.
        /// </summary>
        protected bool db_SetOnline(MMembersInfo member)
        {
            DataTable dt = MMembersInfo(member, "Online1");
            if (dt != null)
            {
                if (dt.Rows.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }

        protected bool db_SetOutline(MMembersInfo member)
        {
            DataTable dt = MMembersInfo(member, "Online0");
            if (dt != null)
            {
                if (dt.Rows.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }

        protected bool db_SetOutline2(MMembersInfo member,SqlConnection conn)
        {
            DataTable dt = MMembersInfo_outline(member, conn);
            if (dt != null)
            {
                if (dt.Rows.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }

        //协作增加成员
        protected bool db_Add(MMembersInfo member)
        {
            DataTable dt = MMembersInfo(member, "Add");
            if (dt != null)
            {
                if (dt.Rows.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }

        //协作删除成员
        protected bool db_Del(MMembersInfo member)
        {
            // The delete request is keyed by ID alone, so the record ID is found first by matching
            // MUID and MID in the Get result. If no row matches, ID becomes 0 and the delete is
            // sent with that value.
            int mid = member.MID;
            int muid = member.MUID;
            member.ID = db_MemberInfo_id(member, muid, mid);
            DataTable dt = MMembersInfo(member, "Del");
            if (dt != null)
            {
                if (dt.Rows.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Scans the Get result for the first row whose MUID and MID both equal the arguments and
        /// returns its ID, or 0 when none match. For rows (ID 5, MUID 7, MID 3) and (ID 6, MUID 8,
        /// MID 3), muid 8 with mid 3 returns 6.
        /// </summary>
        protected int db_MemberInfo_id(MMembersInfo member,int muid,int mid)
        {
            DataTable dt = MMembersInfo(member, "Get");
            int id = 0;
            foreach (DataRow dr in dt.Rows)
            {
                if (muid == Convert.ToInt32(dr["MUID"]) && mid == Convert.ToInt32(dr["MID"]))
                {
                    id = Convert.ToInt32(dr["ID"]);
                    break;
                }
            }
            return id;
        }

        /// <summary>
        /// Fills member from the Get result. When several rows come back, each one overwrites the
        /// previous, so member ends up holding the final row. The Desc column maps to Description,
        /// and Sequence and IsOnline are read as 16-bit values.
        /// </summary>
        protected bool db_MemberInfo(MMembersInfo member)
        {
            DataTable dt = MMembersInfo(member, "Get");
            if (dt != null)
            {
                if (dt.Rows.Count > 0)
                {
                    foreach (DataRow dr in dt.Rows)
                    {
                        member.ID = Convert.ToInt32(dr["ID"]);
                        member.MID = Convert.ToInt32(dr["MID"]);
                        member.MUID = Convert.ToInt32(dr["MUID"]);
                        member.Sequence = Convert.ToInt16(dr["Sequence"]);
                        member.Description = Convert.ToString(dr["Desc"]);
                        member.IsOnline = Convert.ToInt16(dr["IsOnline"]);
                    }
                    return true;
                }
            }
            return false;
        }

        protected DataTable db_DT_MemberInfo(MMembersInfo member)
        {
            DataTable dt = MMembersInfo(member, "Get");
            return dt;
        }

        /// <summary>
        /// A null result is replaced by an empty table, so callers get an empty view instead of
        /// null.
        /// </summary>
        protected ICollection db_MemberView(MMembersInfo member)
        {
            DataTable dt = MMembersInfo(member, "Get");
            if (dt == null)
            {
                dt = new DataTable();
            }
            return dt.DefaultView;
        }

        /// <summary>
        /// Builds one ConstConfig.userlistfmt entry per online row, passing the MUID as format
        /// argument 0 and the HTML-encoded MCName as argument 1.
        /// </summary>
        protected string db_OnlineList(MMembersInfo member)
        {
            DataTable dt = MMembersInfo(member, "GetOnline");
            StringBuilder tempsb = new StringBuilder();
            int memberid = 0;
            string MCName = "";

            foreach (DataRow row in dt.Rows)
            {
                memberid = Convert.ToInt32(row["MUID"]);
                MCName = HttpUtility.HtmlEncode(Convert.ToString(row["MCName"]));
                tempsb.Append(string.Format(ConstConfig.userlistfmt, memberid,MCName));
            }
            return tempsb.ToString();
        }
        //统计在线人数
        protected int db_OnlineCount(MMembersInfo member)
        {
            int onlinecount = 0;
            // The online count is the number of rows the GetOnline request returns for this
            // member's MID.
            DataTable dt = MMembersInfo(member, "GetOnline");
            onlinecount = dt.Rows.Count;
            return onlinecount;
        }
    }

    /// <summary>
    /// Public face of ChatRoomMember; most methods pass straight through to the matching db_
    /// method.
    /// </summary>
    public class RoomMemberOperate : ChatRoomMember
    {
        //会议室成员在线状态
        public bool SetOnline(MMembersInfo member)
        {
            return (db_SetOnline(member));
        }

        //会议室成员下线状态
        public bool SetOutline(MMembersInfo member)
        {
            return (db_SetOutline(member));
        }

        //使用传入连接的成员下线状态
        public bool SetOutline2(MMembersInfo member,SqlConnection conn)
        {
            return (db_SetOutline2(member,conn));
        }
        //增加会议室成员
        public bool Add(MMembersInfo member)
        {
            return (db_Add(member));
        }

        //获取会议室成员信息
        public bool GetMemberInfo(MMembersInfo member)
        {
            return (db_MemberInfo(member));
        }

        //获取会议室成员列表
        public ICollection GetMemberView(MMembersInfo member)
        {
            return (db_MemberView(member));
        }

        //删除会议室成员
        public bool Del(MMembersInfo member)
        {
            return (db_Del(member));
        }

        //会议室在线成员列表
        public string GetOnLineList(MMembersInfo member)
        {
            return db_OnlineList(member);
        }

        //获取会议室所有成员
        public ICollection GetAllMember(MMembersInfo member)
        {
            return (db_DT_MemberInfo(member).DefaultView);
        }

        //根据uid 获取成员在会议室中的id，以便进行修改和删除
        public int MemberID(MMembersInfo member)
        {
            // GetMemberInfo writes the stored ID into member. When no row comes back, member.ID
            // keeps whatever value the caller passed in.
            GetMemberInfo(member);
            int id = member.ID;
            return id;
        }

        //统计在线总人数
        public int OnlineCount(MMembersInfo member)
        {
            return db_OnlineCount(member);
        }

        //在member数据表中查找muid是否存在，外部接口
        public bool MemberExist(MMembersInfo member,int muid)
        {
            bool exist = false;
            // ID, MUID and Sequence are reset to zero before the Get, so the request carries only
            // MID and Description from the caller. The muid argument is then matched against the
            // returned rows.
            member.ID = 0;
            member.MUID = 0;
            member.Sequence = 0;
            DataTable dt = db_DT_MemberInfo(member);
            if (dt != null)
            {
                foreach (DataRow dr in dt.Rows)
                {
                    // IsOnline is overwritten for each row scanned. On a match it holds that
                    // member's flag; otherwise it holds the last row's flag.
                    member.IsOnline = Convert.ToInt16(dr["IsOnline"]);
                    if (muid == Convert.ToInt32(dr["MUID"]))
                    {
                        exist = true;
                        break;
                    }
                }
            }
            return exist;
        }
       
        //ChatRoom页面的成员列表显示
        public string MembersHTML(MMembersInfo dbmember, int uid, bool timeout)
        {
            // Produces one HTML entry per member. After a timeout, every row uses the timeout
            // template with name and MDRZW only. Otherwise the row whose MUID equals uid uses
            // membersHTML_sf and all others use membersHTML_ot, each given MUID, name and MDRZW.
            DataTable dt = db_DT_MemberInfo(dbmember);
            StringBuilder allsb = new StringBuilder();
            string muid;
            string mcname;
            string mdrzw;
            foreach (DataRow dr in dt.Rows)
            {
                muid = Convert.ToString(dr["MUID"]);
                // Name and MDRZW are HTML-encoded before they go into the templates. MUID is
                // numeric text and is passed unencoded.
                mcname = HttpUtility.HtmlEncode(Convert.ToString(dr["MCName"]));
                mdrzw = HttpUtility.HtmlEncode(Convert.ToString(dr["MDRZW"]));
                if (timeout)
                {
                    allsb.Append(string.Format(ConstConfig.membersHTML_timeout, mcname, mdrzw));
                }
                else
                {
                    if (uid == Convert.ToInt32(muid))
                    {
                        allsb.Append(string.Format(ConstConfig.membersHTML_sf, muid, mcname, mdrzw));
                    }
                    else
                    {
                        allsb.Append(string.Format(ConstConfig.membersHTML_ot, muid, mcname, mdrzw));
                    }
                }    
            }
            return allsb.ToString();
        }
        //ChatRoom页面的自由结束成员列表显示
        public string MembersHTML2(MMembersInfo dbmember)
        {
            // Numbers members from 1 in row order, so three rows get num 1, 2 and 3. A null or
            // empty MDRZW becomes an empty string, which selects membersHTML2_2 without that
            // field; otherwise membersHTML2_1 includes it.
            DataTable dt = db_DT_MemberInfo(dbmember);
            StringBuilder allsb = new StringBuilder();
            for (int i = 0; i < dt.Rows.Count; i++)
            {
                string mcname = HttpUtility.HtmlEncode(Convert.ToString(dt.Rows[i]["MCName"]));
                string mdrzw = HttpUtility.HtmlEncode(Convert.ToString(dt.Rows[i]["MDRZW"]));
                int num = i+1;
                if (mdrzw == string.Empty)
                {
                    allsb.Append(string.Format(ConstConfig.membersHTML2_2, num, mcname));
                }
                else
                {
                    allsb.Append(string.Format(ConstConfig.membersHTML2_1, num, mcname, mdrzw));
                }
            }
            return allsb.ToString();
        }
    }
}
