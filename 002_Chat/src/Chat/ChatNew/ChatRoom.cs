/*
 * Wraps a room data-access object behind action names: the private MRoomInfo method turns an
 * action into the fields and action code that object needs, runs it on a new connection from
 * ChatUtility and closes that connection. The protected db_ methods turn the returned DataTable
 * into an HTML string, a bool, or values written back onto the MRoomInfo passed in. RoomOperate
 * exposes these as public calls. It adds helpers that create and find the fixed-name system rooms,
 * convert short flags to and from bool, and fetch an owner id from a group-member lookup. Several
 * calls report their result by changing the MRoomInfo argument (MID, OnlineUserCount, room
 * details), so callers read that object after the call.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace Chat.ChatNew
{
    /// <summary>
    /// Holds the protected database layer. Every db_ method except db_OnlinecoutUpdate2 goes
    /// through MRoomInfo, so each call opens and closes its own connection.
    /// </summary>
    public class ChatRoom
    {
        /// <summary>
        /// Copies only the fields that the chosen action uses onto a fresh data object, then runs
        /// one call. "Add" leaves MID unset while "Update" sends it. An action string that no case
        /// names sets no fields and leaves Action at the object's default, but the call still runs.
        /// </summary>
        private DataTable MRoomInfo(MRoomInfo room, string action)
        {
            ZaltaTro.ClTo_M.Cls_MRoomInfo ClassObj = new ZaltaTro.ClTo_M.Cls_MRoomInfo();
            SqlConnection dbcon = new SqlConnection();
            dbcon = ChatUtility.GetDbcon();
            DataTable dt;

            switch (action)
            {
                case "Add":
                    ClassObj.MName = room.MName;
                    ClassObj.StartDate = room.StartDate;
                    ClassObj.EndDate = room.EndDate;
                    ClassObj.AllowAnyOne = room.AllowAnyOne;
                    ClassObj.IsEnable = room.IsEnable;
                    ClassObj.IsSecrets = room.IsSecrets;
                    ClassObj.CID = room.CID;
                    ClassObj.MUID = room.MUID;
                    ClassObj.Description = room.Description;
                    ClassObj.Action = "ADD";
                    break;
                case "Update":
                    ClassObj.MID = room.MID;
                    ClassObj.MName = room.MName;
                    ClassObj.StartDate = room.StartDate;
                    ClassObj.EndDate = room.EndDate;
                    ClassObj.AllowAnyOne = room.AllowAnyOne;
                    ClassObj.IsEnable = room.IsEnable;
                    ClassObj.CID = room.CID;
                    ClassObj.MUID = room.MUID;
                    ClassObj.IsSecrets = room.IsSecrets;
                    ClassObj.Description = room.Description;
                    ClassObj.Action = "UPDATE";
                    break;
                // The room argument is not read here. The fixed MID 0, MUID 0 and IsEnable 1 are
                // sent whatever the caller passed, so any MRoomInfo works for GetOpen.
                case "GetOpen":
                    ClassObj.MID = 0;
                    ClassObj.MUID = 0;
                    ClassObj.IsEnable = 1; 
                    ClassObj.Action = "GET";
                    break;
                case "GetAdmin":
                    ClassObj.MUID = room.MUID;
                    ClassObj.Action = "GET";
                    break;
                case "GetOne":
                    ClassObj.MID = room.MID;
                    ClassObj.Action = "GET";
                    break;
                case "Del":
                    ClassObj.MID = room.MID;
                    ClassObj.Action = "DEL";
                    break;
                // Close sends IsEnable 0 together with the CLOSE action. The caller's own IsEnable
                // value is ignored.
                case "Close":
                    ClassObj.MID = room.MID;
                    ClassObj.IsEnable = 0;
                    ClassObj.Action = "CLOSE";
                    break;
                case "Online":
                    ClassObj.MID = room.MID;
                    ClassObj.OnlineUserCount = room.OnlineUserCount;
                    ClassObj.Action = "ONLINE";
                    break;
            }

            // All cases share this path: run the call, then close dbcon before the table is
            // returned.
            dt = ClassObj.MRoomInfo(dbcon);
            dbcon.Close();
            return dt;
        }

        /// <summary>
        /// Unlike MRoomInfo, this uses the caller's connection and closes it before returning. The
        /// caller cannot go on using that connection after this call.
        /// </summary>
        private DataTable MRoomInfo_Online(MRoomInfo room,SqlConnection dbcon)
        {
            ZaltaTro.ClTo_M.Cls_MRoomInfo ClassObj = new ZaltaTro.ClTo_M.Cls_MRoomInfo();
            
            ClassObj.MID = room.MID;
            ClassObj.OnlineUserCount = room.OnlineUserCount;
            ClassObj.Action = "ONLINE";

            DataTable dt = ClassObj.MRoomInfo(dbcon);
            dbcon.Close();
            return dt;
        }

        /// <summary>
        /// Builds one HTML fragment per room owned by room.MUID. Each row fills {0}=MID,
        /// {1}=HTML-encoded MName and {2}=HTML-encoded MDesc into one of three ConstConfig formats.
        /// The system-room description is checked first, then expiry (now later than EndDate) picks
        /// roomlistfmt2, and otherwise roomlistfmt1 is used. A null table gives an empty string.
        /// </summary>
        protected string db_RoomListAdmin(MRoomInfo room)
        {
            DataTable dt = this.MRoomInfo(room, "GetAdmin");
            System.Text.StringBuilder str = new System.Text.StringBuilder();

           
            if (dt != null)
            {
                string mname = null;
                int mid = 0;
                string mdesc = "", systime, Emdtime;
                foreach (DataRow dr in dt.Rows)
                {
                    mid = Convert.ToInt32(dr["MID"]);
                    mname = System.Web.HttpUtility.HtmlEncode(Convert.ToString(dr["MName"]));
                    // Now and EndDate are both formatted to whole seconds and parsed back, so the
                    // comparison ignores fractions of a second. With now at 10:00:00.7 and EndDate
                    // at 10:00:00, both become 10:00:00, the room is not later than its end, and
                    // roomlistfmt1 is used.
                    systime = System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
                    Emdtime = Convert.ToDateTime(dr["EndDate"]).ToString("yyyy-MM-dd HH:mm:ss");

                    // DBNull.ToString() is empty, so a missing description and an empty one both
                    // give an empty mdesc.
                    if (dr["MDesc"].ToString() == "")
                    {
                        mdesc = "";
                    }
                    else
                    { mdesc = System.Web.HttpUtility.HtmlEncode(Convert.ToString(dr["MDesc"])); }

                    // Compares the raw, unencoded MDesc with the description that AddSystemRoom
                    // writes, so rooms created there use roomlistfmt3 whatever their dates. The
                    // room from IntRoomlist has a different description and goes through the date
                    // check.
                    if (Convert.ToString(dr["MDesc"]) == "3Hmis系统会议")
                    {

                        str.Append(string.Format(ConstConfig.roomlistfmt3, mid, mname, mdesc));
                    }
                    else if (DateTime.Parse(systime) > DateTime.Parse(Emdtime))
                    {
                        str.Append(string.Format(ConstConfig.roomlistfmt2, mid, mname, mdesc));
                    }
                    else
                    {
                        str.Append(string.Format(ConstConfig.roomlistfmt1, mid, mname, mdesc));
                    }
                }
            }
            else
            {
                str.Append("");
            }
            return str.ToString();
        }

        /// <summary>
        /// Scans the open rooms for an exact, case-sensitive MName match with type. On the first
        /// match it writes that row's MID into room and returns true, so with duplicate names the
        /// earliest row wins. With no match, room.MID is left unchanged and the result is false.
        /// </summary>
        protected bool db_IndependRoomExist(MRoomInfo room,string type)
        {
            DataTable dt = this.MRoomInfo(room, "GetOpen");
            string mname = null;
            bool isexist = false;
            foreach (DataRow dr in dt.Rows)
            {
                mname = Convert.ToString(dr["MName"]);

                if (mname == type)
                {
                    room.MID = Convert.ToInt32(dr["MID"]);
                    isexist = true;
                    break;
                }
                else
                {
                    isexist = false;
                }

            }
            return isexist;
        }

        /// <summary>
        /// Returns the GetOpen table as received, so the caller handles a null or empty result.
        /// </summary>
        protected DataTable db_RoomListShow(MRoomInfo room)
        {
            DataTable dt = this.MRoomInfo(room, "GetOpen");
            return dt;
        }

        /// <summary>
        /// Loads the room whose MID is room.MID and copies its columns onto room. If several rows
        /// come back, the last one's values remain. It returns false on a null or empty table
        /// without touching room. The dates are kept as strings, and MNews is assigned as the raw
        /// column object.
        /// </summary>
        protected bool db_RoomInfo(MRoomInfo room)
        {
            DataTable dt = this.MRoomInfo(room, "GetOne");
            if (dt != null && dt.Rows.Count > 0)
            {
                foreach (DataRow dr in dt.Rows)
                {
                    room.MName = Convert.ToString(dr["MName"]);
                    room.StartDate = Convert.ToString(dr["StartDate"]);
                    room.EndDate = Convert.ToString(dr["EndDate"]);
                    room.AllowAnyOne =Convert.ToInt16(dr["AllowAnyOne"]);
                    room.IsEnable =Convert.ToInt16(dr["IsEnable"]);
                    room.IsSecrets = Convert.ToInt16(dr["IsSecrets"]);
                    room.CID = Convert.ToInt32(dr["CID"]);
                    room.MUID = Convert.ToInt32(dr["MUID"]);
                    room.Description =Convert.ToString(dr["MDesc"]);
                    room.MNews = dr["MNews"];
                    room.MCName = Convert.ToString(dr["MCName"]);
                    
                }
                return true;
            }
            else
            {
                return false;
            }


        }

        /// <summary>
        /// Reads only OnlineUserCount. An empty or DBNull value becomes 0 instead of failing in
        /// Convert.ToInt32.
        /// </summary>
        protected bool db_RoomInfo_onlinecount(MRoomInfo room)
        {
            DataTable dt = this.MRoomInfo(room, "GetOne");
            if (dt != null && dt.Rows.Count > 0)
            {
                foreach (DataRow dr in dt.Rows)
                {
                    if (dr["OnlineUserCount"].ToString() == "")
                    {
                        room.OnlineUserCount = 0;
                    }
                    else
                    {
                        room.OnlineUserCount = Convert.ToInt32(dr["OnlineUserCount"]);
                    }
                }
                return true;
            }
            else
            {
                return false;
            }


        }
         

        



        /// <summary>
        /// Delete, close, add, update and the online-count updates below all share one rule. They
        /// return true only when the data object returns a non-null table with at least one row.
        /// </summary>
        protected bool db_RoomDel(MRoomInfo room)
        {
            DataTable dt = this.MRoomInfo(room, "Del");
            if (dt != null && dt.Rows.Count > 0)
            {
                    return true;
                
            }
            else
            {
                    return false;
            }


        }

        protected bool db_RoomClose(MRoomInfo room)
        {
            DataTable dt = this.MRoomInfo(room, "Close");
            if (dt != null && dt.Rows.Count > 0)
            {
                 return true;
            }
            else
            {
                return false;
            }


        }

        protected bool db_RoomAdd(MRoomInfo room)
        {
            DataTable dt = this.MRoomInfo(room, "Add");
            if (dt != null && dt.Rows.Count > 0)
            {
                    return true;
            }
            else
            {
                return false;
            }


        }

        protected bool db_RoomUpdate(MRoomInfo room)
        {
            DataTable dt = this.MRoomInfo(room, "Update");
            if (dt != null && dt.Rows.Count > 0)
            {
                 return true;
                
            }
            else
            {
                    return false;
            }


        }

        protected bool db_OnlinecoutUpdate(MRoomInfo room)
        {
            DataTable dt = this.MRoomInfo(room, "Online");
            if (dt != null && dt.Rows.Count > 0)
            {
                return true;

            }
            else
            {
                return false;
            }


        }

        /// <summary>
        /// The only method that uses a caller-supplied connection. Through MRoomInfo_Online that
        /// connection is closed when this returns.
        /// </summary>
        protected bool db_OnlinecoutUpdate2(MRoomInfo room, SqlConnection conn)
        {
            DataTable dt = MRoomInfo_Online(room,conn);
            if (dt != null && dt.Rows.Count > 0)
            {
                return true;

            }
            else
            {
                return false;
            }
        }
         
         
         
         
    }

    /// <summary>
    /// Public facade over ChatRoom. Most methods forward directly, and the rest combine the
    /// protected calls with fixed room names.
    /// </summary>
    public class RoomOperate:ChatRoom
    {
        public string GetRoomListAdmin(MRoomInfo room)
        {
            return db_RoomListAdmin(room);
        }

        public bool GetRoomInfo(MRoomInfo room)
        {
            return db_RoomInfo(room);
        }

        public DataTable GetRoomListShow(MRoomInfo room)
        {
            return db_RoomListShow(room);
        }

        public bool RoomDel(MRoomInfo room)
        {
            return db_RoomDel(room);
        }

        public bool RoomClose(MRoomInfo room)
        {
            return db_RoomClose(room);
        }

        public bool RoomAdd(MRoomInfo room)
        {
            return db_RoomAdd(room);
        }

        public bool RoomUpdate(MRoomInfo room)
        {
            return db_RoomUpdate(room);
        }
        public bool OnlinecountUpdate(MRoomInfo room)
        {
            return db_OnlinecoutUpdate(room);
        }

        public bool OnlinecountUpdate2(MRoomInfo room,SqlConnection conn)
        {
            return db_OnlinecoutUpdate2(room,conn);
        }

        /// <summary>
        /// The bool from the lookup is ignored. If no row is found, the value returned is whatever
        /// OnlineUserCount the room already held.
        /// </summary>
        public int RoomInfo_onlinecount(MRoomInfo room)
        {
             db_RoomInfo_onlinecount(room);
             int onlinecount = room.OnlineUserCount;
             return onlinecount;
        }

        /// <summary>
        /// Loads the room by MID, treats AllowAnyOne == 1 as allowed, then denies when muid is the
        /// room's MUID. With AllowAnyOne 1 and MUID 7, muid 7 gives false and muid 8 gives true. If
        /// the lookup finds nothing, the checks run on the caller's existing field values.
        /// </summary>
        public bool AllowAnyOne(MRoomInfo room,int muid)
        {
             db_RoomInfo(room);
             bool allow = RoomInfo_Bool(room.AllowAnyOne);
             if (muid == room.MUID)
             {
                 allow = false;
             }

             return allow;
        }

        //表示层用（让数据库的short和c#的bool一致起来）
        public bool RoomInfo_Bool(short a)
        {
            // Only exactly 1 maps to true. Any other value, such as 0, 2 or -1, maps to false.
            bool result = false;
            if (a == 1)
            {
                result = true;
            }
            else
            {
                result = false;
            }
            return result;
        }

        public short RoomInfo_Short( bool a)
        {
           // Inverse of RoomInfo_Bool. true gives 1 and false gives 0, so a round trip keeps 0 and
           // 1 but folds other shorts to 0.
           short result = 0;
           if (a == true)
            {
                result = 1;
            }
            else
            {
                result = 0;
            }
            return result;
        }

        /// <summary>
        /// For the three known type keys it fills dbroom with a fixed name, AllowAnyOne 0, IsEnable
        /// 1, IsSecrets 0, the owner from GetOneAdmin and the system description, then adds the
        /// room. StartDate, EndDate and CID come from whatever the caller already set. RoomAdd only
        /// returns a bool, so the new MID is found by searching open rooms for the same name. No
        /// existence check is made here; SystemRoomExist does that separately. An unknown type
        /// returns 0 without touching the database.
        /// </summary>
        public int AddSystemRoom(MRoomInfo dbroom, string type)
        {
            int mid = 0;

            switch (type)
            {
                case "mireMexOnline"://3Hmis在线交流
                    dbroom.MName = "3Hmis在线用户交流";
                    dbroom.AllowAnyOne = 0;
                    dbroom.IsEnable = 1;
                    dbroom.IsSecrets = 0;
                    dbroom.MUID = GetOneAdmin();
                    dbroom.Description = "3Hmis系统会议";
                    RoomAdd(dbroom);

                    // If the name search finds no open room, dbroom.MID keeps its earlier value,
                    // and that value is returned.
                    db_IndependRoomExist(dbroom, "3Hmis在线用户交流");
                    mid = dbroom.MID;
                    break;
                case "WebService-Xs":
                    dbroom.MName = "3Hmis在线销售咨询";
                    dbroom.AllowAnyOne = 0;
                    dbroom.IsEnable = 1;
                    dbroom.IsSecrets = 0;
                    dbroom.MUID = GetOneAdmin();
                    dbroom.Description = "3Hmis系统会议";
                    RoomAdd(dbroom);

                    db_IndependRoomExist(dbroom, "3Hmis在线销售咨询");
                    mid = dbroom.MID;
                    break;
                case "WebService-Js":
                    dbroom.MName = "3Hmis在线技术支持";
                    dbroom.AllowAnyOne = 0;
                    dbroom.IsEnable = 1;
                    dbroom.IsSecrets = 0;
                    dbroom.MUID = GetOneAdmin();
                    dbroom.Description = "3Hmis系统会议";
                    RoomAdd(dbroom);

                    db_IndependRoomExist(dbroom, "3Hmis在线技术支持");
                    mid = dbroom.MID;
                    break; 
             
            }
            return mid;
        }

        /// <summary>
        /// Uses the same type-to-name mapping as AddSystemRoom. When found, it also writes the
        /// room's MID into dbroom. An unknown type returns false.
        /// </summary>
        public bool SystemRoomExist(MRoomInfo dbroom, string type)
        {
            bool isExist = false;
            switch (type)
            {
                case "mireMexOnline":
                    isExist = db_IndependRoomExist(dbroom, "3Hmis在线用户交流");
                    break;
                case "WebService-Xs":
                    isExist = db_IndependRoomExist(dbroom, "3Hmis在线销售咨询");
                    break;
                case "WebService-Js":
                    isExist = db_IndependRoomExist(dbroom, "3Hmis在线技术支持");
                    break;
            }
            return isExist;

        }

        /// <summary>
        /// Searches with a new MRoomInfo, so when no open room matches, the result is that object's
        /// initial MID. An unknown type returns 0.
        /// </summary>
        public int GetSystemRoomID(string type)
        {
            int mid=0;
            MRoomInfo tempmodel = new MRoomInfo();

             switch (type)
            {
                case "mireMexOnline":
                    db_IndependRoomExist(tempmodel, "3Hmis在线用户交流");
                    mid = tempmodel.MID;
                    break;
                case "WebService-Xs":
                    db_IndependRoomExist(tempmodel, "3Hmis在线销售咨询");
                    mid = tempmodel.MID;
                    break;
                case "WebService-Js":
                    db_IndependRoomExist(tempmodel, "3Hmis在线技术支持");
                    mid = tempmodel.MID;
                    break;
             
            }
             return mid;
            
        } 
        
        /// <summary>
        /// Adds one default room with StartDate set to today as yyyy-MM-dd and a fixed EndDate
        /// literal. Its description differs from the system one, so the admin list judges it by
        /// date. Nothing checks for an existing room, so each call issues another Add.
        /// </summary>
        public void IntRoomlist()
        {
            MRoomInfo dbroom= new MRoomInfo();
            RoomOperate RoomClass = new RoomOperate();

            dbroom.MName = "天天咖啡室";
            dbroom.StartDate = DateTime.Now.ToString("yyyy-MM-dd");
            dbroom.EndDate = "2099-01-01";
            dbroom.AllowAnyOne = 0;
            dbroom.IsEnable = 1;
            dbroom.IsSecrets = 0;
            dbroom.MUID = GetOneAdmin();
            dbroom.Description = "3Hmis初始会议";
            RoomAdd(dbroom);
           

           

        }

        /// <summary>
        /// Opens its own connection through a user-connection object and lists the members of group
        /// 4096 using that object's UserUID and UserPsw. It closes the connection and returns the
        /// Uid of the first row. An empty result makes Rows[0] throw IndexOutOfRangeException.
        /// </summary>
        public int GetOneAdmin()
        {

            GARRAVEX.UserConn.UserConn userconn = new GARRAVEX.UserConn.UserConn();
            SqlConnection CONN = new SqlConnection();
            CONN = userconn.GetSqlDBconn();
            ZaltaTro.ClTo_G.Cls_GetGroupMembers GetGroupmembers = new ZaltaTro.ClTo_G.Cls_GetGroupMembers();
            GetGroupmembers.GroupUid=4096;
            GetGroupmembers.OperationUid=userconn.UserUID;
            GetGroupmembers.Password=userconn.UserPsw; 
           
            DataTable dt = GetGroupmembers.GetGroupMembers(ref CONN);
            CONN.Close();
            int UID = Convert.ToInt32(dt.Rows[0]["Uid"]);
            return UID;
 
        }
    }

   
}
