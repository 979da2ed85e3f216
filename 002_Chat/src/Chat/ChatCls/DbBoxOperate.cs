/*
 * Manages chat rooms, room membership, room styles and chat records by filling reusable parameter
 * objects and running them against a fresh database connection. It also mirrors the results into
 * the MemBox singleton, which holds per-room online counts, member changes and new messages. Each
 * *Operation method maps an action string onto the fields of one shared parameter object, runs its
 * query, closes the connection and returns the resulting table. The higher-level DB_ methods build
 * on those calls: login, logout and timeout each look the room up, check membership, add or remove
 * the member, adjust the online count and post a system message. The methods that change MemBox or
 * build message text take syncRoot. Because C# locks are re-entrant, a locked method can call
 * another locked method on the same thread.
 */
using System;
using System.Data;
using System.Collections;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Web;
using System.Text;
using GARRAVEX.UserConn;
using static ZaltaTro.ClToMod;
using static ZaltaTro.ClTo_L;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_M;


namespace Chat.ChatCls
{
    /// <summary>
    /// Room, member, style and chat-record data access for the chat layer. It extends UserConn,
    /// whose UserUID is used as the owner or member ID when rooms and members are added.
    /// </summary>
    public class DbBoxOperate : UserConn ,IDbBoxOperate, IDisposable
	{
        /// <summary>
        /// Lock object taken by the login, logout, timeout, message and list methods, so that their
        /// MemBox updates and multi-step database sequences do not interleave between threads.
        /// </summary>
        private Object syncRoot ;     

        private DBBox db;
        /// <summary>
        /// MemBox singleton, fetched again with GetInstance right before each use rather than
        /// cached from the constructor.
        /// </summary>
        private MemBox mb;

        /// <summary>
        /// Connection opened by the most recent *Operation call. Each call replaces it and closes
        /// it after the query; Dispose disposes whatever connection is left here.
        /// </summary>
        private SqlConnection dbcon;

        Cls_LoginInfo               cLog;
        Cls_MRecordInfo             cMrec;
        Cls_MMembersInfo            cMmIn;
        Cls_MRoomInfo               cMRin;
        Cls_MRoomStyleInfo          cMRstyIn;
        Cls_GetCatalog              cGcat;
        /// <summary>
        /// Creates one parameter object per kind of operation. These objects live as long as this
        /// instance and are reused by every call, so any field a case does not set keeps the value
        /// from the previous call.
        /// </summary>
        public DbBoxOperate()
        {
            this.cLog = new Cls_LoginInfo();
            this.cMrec = new Cls_MRecordInfo();
            this.cMmIn = new Cls_MMembersInfo();
            this.cMRstyIn = new Cls_MRoomStyleInfo();
            this.cMRin = new Cls_MRoomInfo();
            this.cGcat = new Cls_GetCatalog();

            this.syncRoot = new Object();
        }
        #region public
        /// <summary>
        /// 登录会议
        /// </summary>
        /// <param name="aChatUser"></param>
        /// <returns></returns>
        public ChatRoom DB_LogInMeeting(ChatUser aChatUser)
        {
            // The whole login sequence runs under syncRoot, so the membership check and the member
            // insert cannot interleave with another login, logout or timeout on this instance.
            lock (syncRoot)
            {
                ChatRoom room = new ChatRoom(aChatUser.RoomID);
                // Loads the room's name, flags and current online count from the database.
                // DB_UpdOnlineNum below adds to that loaded count.
                room = this.DB_GetAChatRoom(room);
                // A user who is already a member of the room is not added again. In that case the
                // room is returned unchanged, with no count update and no login message.
                if (!this.DB_MemberExists(aChatUser))
                {
                    bool b = DB_AddAChatUser(aChatUser);
                    if (b)
                    {
                        // Adds 1 to the count loaded above and writes it back. For example, a
                        // stored count of 3 becomes 4 in both the room object and the database.
                        this.DB_UpdOnlineNum(room, 1);
                        mb = MemBox.GetInstance();
                        mb.RoomsOnlie[aChatUser.RoomID] = room.OnLineUserCount;
                        //add login message
                        ChatMessage login = new ChatMessage();
                        // System messages use fixed IDs (0 for login, -1 for logout, -2 for
                        // timeout) instead of a chat-record ID from the database.
                        login.ID = 0;
                        login.SenderUID = aChatUser.UserUID;
                        login.SenderCName = aChatUser.UserName;
                        login.MName = room.Name;
                        login.MID = room.ID;
                        login.CreateDate = System.DateTime.Now.ToString("yyy-MM-dd HH:mm:ss");
                        login.MessageType = "Login";
                        mb.AddMessage(login);
                        login.TargetUID = 0;
                        // NewMessage keeps only the latest message per room ID, so this login
                        // event replaces whatever message was stored there before.
                        mb.NewMessage[room.ID] = login;
                    }

                }
                return room;
            }
        }
        /// <summary>
        /// 退出会议
        /// </summary>
        /// <param name="aChatUser"></param>
        /// <returns></returns>
        protected ChatRoom DB_LogOutMeeting(ChatUser aChatUser)
        {
            lock (syncRoot)
            {
                ChatRoom room = new ChatRoom(aChatUser.RoomID);
                room = this.DB_GetAChatRoom(room);
                // DB_MemberExists also copies the member row's ID into aChatUser.ID.
                // DB_DelAChatUser deletes by that ID, so this check has to run first.
                if (this.DB_MemberExists(aChatUser))
                {
                    aChatUser.LoginTime--;
                    bool b = DB_DelAChatUser(aChatUser);
                    if (b)
                    {
                        // The count is clamped at zero. When it reaches 0 (for example, the last
                        // of 1 users leaves), the room's in-memory state is cleared further down.
                        int num = DB_UpdOnlineNum(room, -1);
                        mb = MemBox.GetInstance();
                        // Keeps the cached online count for the room in step with the value just
                        // written to the database.
                        mb.RoomsOnlie[aChatUser.RoomID] = room.OnLineUserCount;

                        //add logout message
                        ChatMessage logout = new ChatMessage();
                        logout.ID = -1;
                        logout.TargetUID = 0;
                        logout.SenderUID = aChatUser.UserUID;
                        logout.SenderCName = aChatUser.UserName;
                        logout.MName = room.Name;
                        logout.MID = room.ID;
                        logout.CreateDate = System.DateTime.Now.ToString("yyy-MM-dd HH:mm:ss");
                        logout.MessageType = "Logout";
                        mb.AddMessage(logout);
                        mb.NewMessage[room.ID] = logout;
                        if (num == 0)
                        {
                            mb.ClearMemBox(room.ID);
                        }
                    }
                }
                return room;
            }
        }
        /// <summary>
        /// 超时退出会议
        /// </summary>
        /// <param name="aChatUser"></param>
        /// <returns></returns>
        protected ChatRoom DB_TimeOutMeeting(ChatUser aChatUser)
        {
            lock (syncRoot)
            {
                // Follows the same path as logout, but posts a "Timeout" message with ID -2 and
                // does not refresh the RoomsOnlie cache.
                ChatRoom room = new ChatRoom(aChatUser.RoomID);
                room = this.DB_GetAChatRoom(room);

                if (this.DB_MemberExists(aChatUser))
                {
                    aChatUser.LoginTime--;
                    bool b = DB_DelAChatUser(aChatUser);
                    if (b)
                    {
                        int num = DB_UpdOnlineNum(room, -1);
                        //add timeout message
                        ChatMessage timeout = new ChatMessage();
                        timeout.ID = -2;
                        timeout.TargetUID = 0;
                        timeout.SenderUID = aChatUser.UserUID;
                        timeout.SenderCName = aChatUser.UserName;
                        timeout.MName = room.Name;
                        timeout.MID = room.ID;
                        timeout.CreateDate = System.DateTime.Now.ToString("yyy-MM-dd HH:mm:ss");
                        timeout.MessageType = "Timeout";
                        mb = MemBox.GetInstance();
                        mb.AddMessage(timeout);
                        mb.NewMessage[room.ID] = timeout;
                        if (num == 0)
                        {
                            mb.ClearMemBox(room.ID);
                        }
                    }
                }
                return room;
            }
        }

        //取得新的聊天记录
        protected string DB_GetLoginMessage(int Rid, int Mid)
        {
            // Builds HTML for every chat record newer than Mid in room Rid. When Mid is 0 it
            // returns an empty string without querying.
            lock (syncRoot)
            {
                StringBuilder body = new StringBuilder();
                if (Mid != 0)
                {
                    // DB_GetNewMessage also locks syncRoot. This nested lock is re-entrant on the
                    // same thread, so it does not deadlock.
                    ICollection icoll = DB_GetNewMessage(Rid, Mid);
                    IEnumerator ee = icoll.GetEnumerator();
                    DataRowView dr = null;
                    int intUID = 0;
                    long Sid = 0;
                    string content = string.Empty;
                    string speaker = string.Empty;
                    string senderName = string.Empty;
                    string targetName = string.Empty;
                    string strTime = string.Empty;
                    while (ee.MoveNext())
                    {
                        dr = (DataRowView)ee.Current;
                        Sid = Convert.ToInt64(dr["CRId"]);
                        // Sender and target names are HTML-encoded before they go into the markup.
                        // The content comes from ChatUtility.GetContent and is inserted as
                        // returned.
                        senderName = HttpUtility.HtmlEncode(dr["SenderCName"].ToString());
                        targetName = HttpUtility.HtmlEncode(dr["TargetCName"].ToString());
                        intUID = Convert.ToInt32(dr["TargetUID"]);
                        content = ChatUtility.GetContent(dr["Content"]);
                        DateTime createDate = Convert.ToDateTime(dr["CreateDate"]);
                        strTime = createDate.ToString("yyyy-MM-dd HH:mm:ss");
                        // TargetUID 0 marks a message to everyone and uses the to-all prefix. Any
                        // other ID uses the prefix that names both sender and target.
                        if (intUID == 0)
                        {
                            speaker = string.Format(ConstConfig.toallprefix, senderName);
                        }
                        else
                        {
                            speaker = string.Format(ConstConfig.towhoprefix, senderName, targetName);
                        }
                        content = speaker + content;
                        // The placeholders of ConstConfig.msg are filled with the user style, the
                        // record ID, the prefixed content, the time and the sender's UID.
                        body.Append(string.Format(ConstConfig.msg, ConstConfig.userstyle, Sid, content, strTime, dr["SenderUID"]));
                    }
                }
                return body.ToString();
            }
        }
        public string DB_GetRoomName(ChatRoom aChatRoom)
        {
            return aChatRoom.Name;
        }
        #endregion
        #region private
        //会议成员信息SpMemberInfoOperation
        public DataTable DB_MemberInfoOperation(string MemberAction, object RoomObject)
        {
            DataTable retDt = null;
            dbcon = ChatUtility.GetDbcon();
            switch (MemberAction)
            {
                case "ADDAMEMBER":
                    // For this action RoomObject must be a boxed int room ID. The member UID comes
                    // from the inherited UserUID, not from a ChatUser.
                    cMmIn.MID    = (int)RoomObject;
                    cMmIn.MUID   = UserUID;
                    cMmIn.ID     = 0;
                    cMmIn.Action = "ADD";
                    break;
                case "ADDALIMITMEMBER":
                    // Unlike ADDAMEMBER, this action takes both the room and the member UID from
                    // the ChatUser passed in.
                    cMmIn.MID    = ((ChatUser)RoomObject).RoomID;
                    cMmIn.MUID   = ((ChatUser)RoomObject).UserUID;
                    cMmIn.ID     = 0;
                    cMmIn.Action = "ADD";
                    break;
                case "GETAMEMBER":
                    cMmIn.ID     = (int)RoomObject;
                    cMmIn.MID    = 0;
                    cMmIn.Action = "GET";
                    break;
                case "GETMOREMEMBER":
                    // An ID of 0 together with a room ID selects every member row of that room.
                    // DB_MemberExists and DB_GetMoreMember rely on this.
                    cMmIn.MID    = (int)RoomObject;
                    cMmIn.ID     = 0;
                    cMmIn.MUID   = 0;
                    cMmIn.Action = "GET";
                    break;
                case "DELAMEMBER":
                    // Deletes by member row ID only. MID and MUID are left at whatever the
                    // previous call set.
                    cMmIn.ID     = (int)RoomObject;
                    cMmIn.Action = "DEL";
                    break;
                case "DELMOREMEMBER":
                    cMmIn.MID    = (int)RoomObject;
                    cMmIn.ID     = 0;
                    cMmIn.Action = "DEL";
                    break;
                default:
                    break;
            }
            retDt = cMmIn.MMembersInfo(dbcon);
            if (dbcon != null) { dbcon.Close(); }
            return retDt;
        }
        
        //群组样式信息SpRoomStyleInfoOperation
        public DataTable DB_RoomStyleOperation(string RoomStyleAction, object RoomObject)
        {
            DataTable retDt = null;
            dbcon = ChatUtility.GetDbcon();
            switch (RoomStyleAction)
            {
                case "ADDAROOMSTYLE":
                    ChatRoomStyle roomstyle = (ChatRoomStyle)RoomObject;
                    cMRstyIn.MID             = roomstyle.MID;
                    cMRstyIn.UIStyleName     = roomstyle.StyleName;
                    cMRstyIn.UderLine        = roomstyle.UnderLine;
                    cMRstyIn.Italic          = roomstyle.ItaLic;
                    cMRstyIn.FontSize        = roomstyle.FontSize;
                    cMRstyIn.FontName        = roomstyle.FontName;
                    cMRstyIn.FontColor       = roomstyle.FontColor;
                    cMRstyIn.BackGroundColor = roomstyle.BackGroundColor;
                    cMRstyIn.Action          = "ADD";
                    break;
                case "GETAROOMSTYLE":
                    cMRstyIn.UIStyleID       = (int)RoomObject;
                    cMRstyIn.Action          = "GET";
                    break;
                case "GETMOREROOMSTYLE":
                    cMRstyIn.MID             = (int)RoomObject;
                    cMRstyIn.UIStyleID       = 0;
                    cMRstyIn.Action          = "GET";
                    break;
                case "DELAROOMSTYLE":
                     cMRstyIn.UIStyleID      = (int)RoomObject;
                     cMRstyIn.Action         = "DEL";
                     break;
                // In this method the "DELMOREMEMBER" action removes styles by room ID (MID).
                case "DELMOREMEMBER":
                     cMRstyIn.MID            = (int)RoomObject;
                     cMRstyIn.Action         = "DEL";
                     break;
                default:
                     break;                
	        }
            retDt = cMRstyIn.MRoomStyleInfo(dbcon);
            if (dbcon != null) { dbcon.Close(); }
            return retDt;
        }

        //会议记录
        private DataTable DB_MessageInfoOperation(string MessageAction, object ChatObj)
        {
            DataTable retDt = new DataTable();
            dbcon = ChatUtility.GetDbcon();
            ChatMessage message = null;
            ChatRoom room       = null;

            switch (MessageAction)
            {
                case "ADDAMESSAGE":  
                    message           = (ChatMessage)ChatObj;
                    // The message text itself is not sent to the database. DB_AddMessage writes it
                    // to a file under the returned record ID.
                    cMrec.MID         = message.MID;
                    cMrec.MName       = message.MName;
                    cMrec.Suffix      = ".html";
                    cMrec.SenderUID   = message.SenderUID;
                    cMrec.TargetUID   = message.TargetUID;
                    cMrec.Action      = "ADD";
                    break;
                case "DELETEAMESSAGE":
                    // ChatObj must be a boxed long here. A boxed int would throw
                    // InvalidCastException when unboxed.
                    cMrec.CRID        = (long)ChatObj;
                    cMrec.Action      = "DEL";
                    break;
                case "GETAMESSAGE":
                    message           = (ChatMessage)ChatObj;
                    cMrec.CRID        = message.ID;
                    cMrec.MID         = 0;
                    cMrec.Action      = "GET";
                    break;
                case "GETNEWMESSAGE":
                    room              = (ChatRoom)ChatObj;
                    cMrec.MID         = room.ID;
                    // GETNEW uses the room's MaxMsgId as a lower bound on CRID, so only records
                    // after that point are returned.
                    cMrec.CRID        = room.MaxMsgId;
                    cMrec.Action      = "GETNEW";
                    break;
                case "GETLASTMESSAGE":
                    cMrec.MID         = (int)ChatObj;
                    cMrec.Action      = "GETLAST";
                    break;
                case "GETALLMESSAGE":
                    cMrec.MID         = (int)ChatObj;
                    cMrec.CRID        = 0;
                    cMrec.MName       = null;
                    cMrec.SenderUID   = 0;
                    cMrec.TargetUID   = 0;
                    cMrec.Action      = "GET";
                    break;
                default:
                    break;
            }
            retDt = cMrec.MRecordInfo(ref dbcon);
            if (dbcon != null) { dbcon.Close(); }
            return retDt;
        }
        //会议室信息SpRoomInfoOperation
        private DataTable DB_RoomInfoOperation(string RoomAction, ChatRoom aChatRoom)
        {
            DataTable retDt = null;
            dbcon = ChatUtility.GetDbcon();
            switch (RoomAction)
            {
                case "ADDAROOM":
                    ((ClsAcNec)cMRin).CID  = aChatRoom.CID;
                    cMRin.MName            = aChatRoom.Name;
                    cMRin.AllowAnyOne      = Convert.ToInt16(aChatRoom.IsLimitUsrs);
                    cMRin.IsEnable         = Convert.ToInt16(aChatRoom.IsEnable);
                    cMRin.IsSecrets        = Convert.ToInt16(aChatRoom.IsSecret);
                    cMRin.MUID             = UserUID;
                    cMRin.StartDate        = aChatRoom.StartTime;
                    cMRin.EndDate          = aChatRoom.EndTime;
                    cMRin.MNews            = aChatRoom.News;
                    cMRin.Description      = aChatRoom.Desc;
                    cMRin.OnlineUserCount  = 0;
                    cMRin.Action           = "ADD";
                    break;
                case "CLOSEAROOM":
                    cMRin.IsEnable         = 0;
                    // Sets IsEnable to 0 for the room with the "CLOSE" action.
                    cMRin.MID              = aChatRoom.ID;
                    cMRin.Action           = "CLOSE";
                    break;
                case "DELETEAROOM":
                    cMRin.MID              = aChatRoom.ID;
                    cMRin.Action           = "DEL";
                    break;
                case "UPDATEONLINENUM":
                    cMRin.MID              = aChatRoom.ID;
                    // The count sent here is the value DB_UpdOnlineNum has already adjusted and
                    // clamped on the room object.
                    cMRin.OnlineUserCount  = aChatRoom.OnLineUserCount;
                    cMRin.Action           = "ONLINE";
                    break;
                case "UPDATEROOMINFO":
                    cMRin.MName            = aChatRoom.Name;
                    cMRin.MID              = aChatRoom.ID;
                    cMRin.AllowAnyOne      = Convert.ToInt16(aChatRoom.IsLimitUsrs);
                    cMRin.IsEnable         = Convert.ToInt16(aChatRoom.IsEnable);
                    cMRin.IsSecrets        = Convert.ToInt16(aChatRoom.IsSecret);
                    cMRin.MUID             = UserUID;
                    cMRin.StartDate        = aChatRoom.StartTime;
                    cMRin.EndDate          = aChatRoom.EndTime;
                    cMRin.MNews            = aChatRoom.News;
                    cMRin.Description      = aChatRoom.Desc;
                    cMRin.OnlineUserCount  = aChatRoom.OnLineUserCount;
                    ((ClsAcNec)cMRin).CID  = 0;
                    cMRin.Action           = "UPDATE";
                    break;
                case "GETSINGLEROOM":
                    cMRin.MID              = aChatRoom.ID;
                    cMRin.Action           = "GET";
                    // Dates are nulled so that values left by a previous add or update are not
                    // sent with this lookup.
                    cMRin.StartDate        = null;
                    cMRin.EndDate          = null;
                    break;
                case "GETMULTIPLEROOM":
                    // Selects the rooms whose MUID is the inherited UserUID, with MID 0 for no
                    // single-room filter.
                    cMRin.MUID             = UserUID;
                    cMRin.MID              = 0;
                    cMRin.Action           = "GET";
                    cMRin.StartDate        = null;
                    cMRin.EndDate          = null;
                    break;
                case "GETALLAVAILABLEROOM":
                    ((ClsAcNec)cMRin).CID  = 0;
                    cMRin.MID              = 0;
                    cMRin.MName            = null;
                    cMRin.StartDate        = null;
                    cMRin.EndDate          = null;
                    // Filter values for the room-list query: AllowAnyOne 1, IsEnable 1 and
                    // IsSecrets 0, with the text and ID fields cleared.
                    cMRin.AllowAnyOne      = 1;
                    cMRin.IsEnable         = 1;
                    cMRin.MNews            = null;
                    cMRin.MUID             = 0;
                    cMRin.IsSecrets        = 0;
                    cMRin.Description      = null;
                    cMRin.Action           = "GET";
                    break;
                default:
                    break;
            }
            retDt = cMRin.MRoomInfo(dbcon);
            if (dbcon != null) { dbcon.Close(); }
            return retDt;
        }
        //Messages相关操作
        //增加一条聊天记录
        protected bool DB_AddMessage(ChatMessage aMessage)
        {
            lock (syncRoot)
            {
                bool b = false;
                DataTable dtblRoomMember = DB_MessageInfoOperation("ADDAMESSAGE", aMessage);
                // Success means the insert returned at least one row. Without a row nothing is
                // written and MemBox is left alone.
                if (dtblRoomMember != null && dtblRoomMember.Rows.Count > 0)
                {
                    b = true;
                }
                //写文件
                if (b)
                {
                    DataRow drowMessage = dtblRoomMember.Rows[0];
                    long Sid = Convert.ToInt64(drowMessage["CRID"]);
                    string targetName = drowMessage["TargetCName"].ToString();
                    int intUID = aMessage.SenderUID;
                    string content = aMessage.Content;
                    // The file is keyed by the new record ID and the sender's UID. The result
                    // replaces b, but the formatting and MemBox updates below run whether or not
                    // the write succeeded.
                    b = ChatUtility.WriteContent("MRecord", Sid, intUID, content);
                    int roomid = aMessage.MID;
                    DateTime createDate = Convert.ToDateTime(drowMessage["CreateDate"]);
                    string strTime = createDate.ToString("yyyy-MM-dd HH:mm:ss");
                    string senderName = HttpUtility.HtmlEncode(drowMessage["SenderCName"].ToString());
                    string toName = HttpUtility.HtmlEncode(drowMessage["TargetCName"].ToString());
                    int msgToUID = aMessage.TargetUID;
                    string speaker = string.Empty;
                    if (msgToUID == 0)
                    {
                        speaker = string.Format(ConstConfig.toallprefix, senderName);
                    }
                    else
                    {
                        speaker = string.Format(ConstConfig.towhoprefix, senderName, toName);
                    }
                    content = speaker + content;
                    content = string.Format(ConstConfig.msg, ConstConfig.userstyle, Sid, content, strTime, intUID);

                    aMessage.Content = content;
                    aMessage.ID = Sid;
                    aMessage.TargetCName = targetName;
                    mb = MemBox.GetInstance();
                    // MsgInitPoint is set only once per room, by that room's first message.
                    // MsgLastPoint moves with every message. For example, records 100 and then 101
                    // in room 5 leave init at 100 and last at 101.
                    if (!mb.MsgInitPoint.ContainsKey(roomid))
                    {
                        mb.MsgInitPoint.Add(roomid, Sid);
                    }
                    mb.MsgLastPoint[roomid] = Sid;//remember the last

                    mb.NewMessage[roomid] = aMessage;
                    mb.AddMessage(aMessage);
                }
                return b;
            }
        }
        ///private Members相关操作
        //检查成员是否存在于某个房间里面
        private bool DB_MemberExists(ChatUser aChatUser)
        {
            bool b = false;
            DataTable dt = DB_MemberInfoOperation("GETMOREMEMBER", aChatUser.RoomID);
            if (dt != null)
            {
                // DataTable.Select takes a filter expression, so this builds a plain "MUID=<uid>"
                // comparison from the integer UID.
                DataRow[] drs = dt.Select("MUID=" + aChatUser.UserUID);
                if (drs.Length > 0)
                {
                    aChatUser.ID = Convert.ToInt32(drs[0]["ID"]);
                    b = true;
                }
            }
            return b;
        }
        /// <summary>
        /// Adds the inherited UserUID to the user's room, sets aChatUser.ID from the returned row,
        /// and records the change in MemBox as an "Add" for that room.
        /// </summary>
        private bool DB_AddAChatUser(ChatUser aChatUser)
        {
            bool b = false;
            DataRowView dr = null;
            int rid = aChatUser.RoomID;
            
            //add in db
            DataTable dt = DB_MemberInfoOperation("ADDAMEMBER", rid);
            //set chatUser's id
            int intID = 0; 
            string cname = string.Empty;
            if (dt != null && dt.Rows.Count > 0)
            {   
                dr = dt.DefaultView[0];
                intID = Convert.ToInt32(dr["ID"]);
                aChatUser.ID = intID;
                
                mb = MemBox.GetInstance();
                // The member row view is kept in MemBox, and NewMember with NewMemberAction tell
                // readers what the latest change for this room was.
                mb.AddMember(rid, dr);
                mb.NewMember[rid] = aChatUser;
                mb.NewMemberAction[rid] = "Add";
                b = true;
            }
            return b;
        }
        //增加一个私聊者，一旦私聊成员增加之后，该房间成为受限制房间
        protected bool DB_AddALimitChatUser(ChatUser aChatUser)
        {
            bool b = false;
            DataRowView dr = null;
            int rid = aChatUser.RoomID;
            int uid = aChatUser.UserUID;

            //add in db
            DataTable dt = DB_MemberInfoOperation("ADDALIMITMEMBER", aChatUser);
            //set chatUser's id
            int intID = 0;
            string cname = string.Empty;
            if (dt != null && dt.Rows.Count > 0)
            {
                dr = dt.DefaultView[0];
                intID = Convert.ToInt32(dr["ID"]);
                aChatUser.ID = intID;
                b = true;
            }
            return b;
        }
        
        //增加一个会议样式
        public bool DB_AddAChatRoomStyle(ChatRoomStyle aChatRoomStyle)
        {
            bool b = false;
            DataRowView dr = null;
            int MID = aChatRoomStyle.MID;
            DataTable dt = DB_RoomStyleOperation("ADDAROOMSTYLE", aChatRoomStyle);
            int UIStyleID = 0;
            if (dt != null && dt.Rows.Count > 0)
            {
                dr = dt.DefaultView[0];
                UIStyleID = Convert.ToInt32(dr["UIStyleID"]);
                aChatRoomStyle.UIStyleID = UIStyleID;
                b = true;
            }
            return b;
        }
        //获取会议样式
        protected ChatRoomStyle DB_GetAChatRoomStyle(int UIStyleId)
        {
            DataRowView dr = null;
            DataTable dt = DB_RoomStyleOperation("GETAROOMSTYLE", UIStyleId);
            ChatRoomStyle roomStyle = new ChatRoomStyle();
            if (dt != null && dt.Rows.Count > 0)
            {
                dr = dt.DefaultView[0];
                roomStyle.UIStyleID = Convert.ToInt32(dr["UIStyleID"]);
                roomStyle.StyleName = ChatUtility.strNotNullValue(dr["UIStyleName"]);
                roomStyle.FontName = ChatUtility.strNotNullValue(dr["FontName"]);
                roomStyle.FontColor = ChatUtility.strNotNullValue(dr["FontColor"]);
                roomStyle.FontSize = Convert.ToInt16(dr["FontSize"]);
                roomStyle.ItaLic = Convert.ToInt16(dr["ItaLic"]);
                roomStyle.MID = Convert.ToInt32(dr["MID"]);
                // The column is read as "UderLine", matching the parameter field name used on
                // insert.
                roomStyle.UnderLine = Convert.ToInt16(dr["UderLine"]);
                roomStyle.BackGroundColor = ChatUtility.strNotNullValue(dr["BackGroundColor"]);
            }
            return roomStyle;
        }
        //重新读取群组成员列表
        private void ResetMemberList(int Rid)
        {
            ICollection icoll = DB_GetMoreMember(Rid);
            IEnumerator ee = icoll.GetEnumerator();
            mb = MemBox.GetInstance();
            Hashtable hashMember = null;
            int memberID = 0;
            while (ee.MoveNext())
            {
                DataRowView member = (DataRowView)ee.Current;
                memberID = Convert.ToInt32(member["ID"]);
                hashMember = new Hashtable();
                hashMember[memberID] = member;
                mb.MemberList[Rid] = hashMember;
            }
        }
        //删除某个群组的人
        protected bool DB_DelAChatUser(ChatUser aChatUser)
        {
            bool b = true;
            int rid = aChatUser.RoomID;
            db = DBBox.GetInstance();
            int ID = aChatUser.ID;
            mb = MemBox.GetInstance();
            mb.DelMember(rid, aChatUser);
            mb.NewMember[rid] = aChatUser;
            mb.NewMemberAction[rid] = "Del";
            // aChatUser.ID must already hold the member row ID, which DB_MemberExists sets.
            // Otherwise the delete uses whatever ID the object carries.
            DataTable dt = DB_MemberInfoOperation("DELAMEMBER", ID);
            
            return b;
        }
        //删除某个群组的所有人
        protected bool DB_DelMoreChatUser(int rid)
        {
            bool b = true;
            db = DBBox.GetInstance();
            DataTable dt = DB_MemberInfoOperation("DELMOREMEMBER", rid);
            return b;
        }
        protected bool DB_DelAMessage(long Mid)
        {
            bool b = true;
            DataTable dt = DB_MessageInfoOperation("DELETEAMESSAGE", Mid);
            return b;
        }
        //更新房间在线人数
        private int DB_UpdOnlineNum(ChatRoom aChatRoom, int num)
        {
            int rid = aChatRoom.ID;
            aChatRoom.OnLineUserCount += num;
            if (aChatRoom.OnLineUserCount < 0)
            {
                aChatRoom.OnLineUserCount = 0;
            }
            DataTable dt = DB_RoomInfoOperation("UPDATEONLINENUM", aChatRoom);
            return aChatRoom.OnLineUserCount;
        }
        #endregion
        #region interface
        #region memory
        /// <summary>
        /// The members in this region return fixed values (0 or null) without touching the
        /// database.
        /// </summary>
        public int DB_GetMembersCount()
        {
            return 0;
        }
        public DataTable DB_GetOnlineUsersCollection()
        {
            return null;
        }
        public DataTable DB_InsertMeetingMsg()
        {
            return null;
        }
        public DataTable DB_DeleteMeetingMsg()
        {
            return null;
        }
        #endregion
        //取得房间信息，实际是取得ID和名字
        protected ChatRoom DB_GetAChatRoom(ChatRoom aChatRoom)
        {
            DataTable dt = DB_RoomInfoOperation("GETSINGLEROOM", aChatRoom);
            if (dt != null && dt.Rows.Count > 0)
            {
                aChatRoom.ID = Convert.ToInt32(dt.Rows[0]["MID"]);
                aChatRoom.UID = (int)dt.Rows[0]["MUID"];
                aChatRoom.Name = ChatUtility.strNotNullValue(dt.Rows[0]["MName"]);
                aChatRoom.Desc = ChatUtility.strNotNullValue(dt.Rows[0]["MDesc"]);
                aChatRoom.News = ChatUtility.bytNotNullValue(dt.Rows[0]["MNews"]);
                // Start and end dates are stored on the room as short date strings in the current
                // culture.
                aChatRoom.StartTime = Convert.ToDateTime(dt.Rows[0]["StartDate"]).ToShortDateString();
                aChatRoom.EndTime = Convert.ToDateTime(dt.Rows[0]["EndDate"]).ToShortDateString();
                aChatRoom.IsEnable = Convert.ToBoolean(dt.Rows[0]["IsEnable"]);
                aChatRoom.IsSecret = Convert.ToBoolean(dt.Rows[0]["IsSecrets"]);
                aChatRoom.IsLimitUsrs = Convert.ToBoolean(dt.Rows[0]["AllowAnyone"]);
                aChatRoom.OnLineUserCount = ChatUtility.intNotNullValue(dt.Rows[0]["OnlineUserCount"]);
                aChatRoom.IsExists = true;
            }
            return aChatRoom;
        }
        //取得房间在线人数
        protected int DB_GetRoomOnline(ChatRoom aChatRoom)
        {
            // Reloads the room from the database, so the count returned is the stored value and
            // not a cached one.
            aChatRoom = this.DB_GetAChatRoom(aChatRoom);
            return (aChatRoom.OnLineUserCount);
        }
        //取得所有房间
        protected ICollection DB_GetMoreRoom()
        {
            // A null result is turned into an empty table, so callers always get a view they can
            // enumerate.
            DataTable dt = DB_RoomInfoOperation("GETMULTIPLEROOM", null);
            if (dt == null) { dt = new DataTable(); }
            return (dt.DefaultView);
        }
        //取得所有房间
        protected ICollection DB_GetALLRoom()
        {
            // Returns the enabled, open, non-secret rooms selected by the GETALLAVAILABLEROOM
            // filter, as an empty view when there are none.
            DataTable dt = DB_RoomInfoOperation("GETALLAVAILABLEROOM", null);
            if (dt == null) { dt = new DataTable(); }
            return (dt.DefaultView);
        }
        //取得某个房间的所有人
        protected ICollection DB_GetMoreMember(int Rid)
        {
            DataTable dt = DB_MemberInfoOperation("GETMOREMEMBER", Rid);
            if (dt == null) { dt = new DataTable(); }
            return (dt.DefaultView);
        }
        //取得所有房间样式
        protected ICollection DB_GetMoreRoomStyle(int Rid)
        {
            DataTable dt = DB_RoomStyleOperation("GETMOREROOMSTYLE", Rid);
            if (dt == null) { dt = new DataTable(); }
            return (dt.DefaultView);
        }
        //增加一个房间
        protected bool DB_AddAChatRoom(ChatRoom aChatRoom)
        {
            // On success the new room's MID from the returned row is written back into
            // aChatRoom.ID.
            DataTable dt = DB_RoomInfoOperation("ADDAROOM", aChatRoom);
            if (dt != null && dt.Rows.Count > 0)
            {
                aChatRoom.ID = Convert.ToInt32(dt.Rows[0]["MID"]);
                return (true);
            }
            return (false);
        }
        //更新房间
        protected bool DB_UpdAChatRoom(ChatRoom aChatRoom)
        {
            // The update succeeds only if the procedure returns a row, whose MID is copied back
            // onto the room.
            DataTable dt = DB_RoomInfoOperation("UPDATEROOMINFO", aChatRoom);
            if (dt != null && dt.Rows.Count > 0)
            {
                aChatRoom.ID = Convert.ToInt32(dt.Rows[0]["MID"]);
                return (true);
            }
            return (false);
        }
        //删除房间
        protected bool DB_DelAChatRoom(ChatRoom aChatRoom)
        {
            DataTable dt = DB_RoomInfoOperation("DELETEAROOM", aChatRoom);
            if (dt != null && dt.Rows.Count > 0)
            {
                return (true);
            }
            return (false);
        }
        //取得一条聊天记录，感觉没必要，为了统一才写的
        public bool DB_GetAMessage(ChatMessage aChatMessage)
        {
            // Reports only whether a record with the message's ID exists. The message object is
            // not filled in.
            DataTable dt = DB_MessageInfoOperation("GETAMESSAGE", aChatMessage);
            if (dt != null && dt.Rows.Count > 0)
            {
                return (true);
            }
            return (false);
        }
        //判断房间是否存在
        public bool DB_RoomExists(ChatRoom aChatRoom)
        {
            db = DBBox.GetInstance();
            // The room exists when the single-room lookup returns at least one row.
            DataTable dt = DB_RoomInfoOperation("GETSINGLEROOM", aChatRoom);
            return (dt.Rows.Count > 0 ? true : false);
        }
        //取得房间列表
        protected string DB_GetRoomList()
        {
            // Rebuilds the room list HTML and refreshes MemBox: RoomsCount gets the number of
            // rows, and RoomsOnlie gets each room's stored online count.
            lock (syncRoot)
            {
                mb = MemBox.GetInstance();
                ICollection icoll = DB_GetALLRoom();
                IEnumerator ee = icoll.GetEnumerator();
                mb.RoomsCount = icoll.Count;
                StringBuilder sb = new StringBuilder();
                string htmlcontent = string.Empty;
                int rid = 0;
                DataRowView dr = null;
                string name = string.Empty;
                int onlineNum = 0;
                while (ee.MoveNext())
                {
                    dr = (DataRowView)ee.Current;
                    rid = Convert.ToInt32(dr["Mid"]);
                    onlineNum = ChatUtility.intNotNullValue(dr["OnlineUserCount"]);
                    // Room names are HTML-encoded before they are placed into roomlistfmt with the
                    // room ID and online count.
                    name = HttpUtility.HtmlEncode(ChatUtility.strNotNullValue(dr["MName"]));
                    mb.RoomsOnlie[rid] = onlineNum;
                    sb.Append(string.Format(ConstConfig.roomlistfmt, rid, name, onlineNum));
                }
                return (sb.ToString());
            }

        }
        //取得某个房间的人列表
        protected string DB_GetMemberList(int Rid, int Cuid)
        {
            // Builds the member list HTML for room Rid. The entry whose Muid equals Cuid uses
            // selffmt and all others use otherfmt.
            lock (syncRoot)
            {
                ICollection coll = DB_GetMoreMember(Rid);
                IEnumerator ee = coll.GetEnumerator();
                StringBuilder sb = new StringBuilder();

                #region
                string srowId = string.Empty;
                string cname = string.Empty;
                string uid = string.Empty;
                DataRowView dr = null;
                string retStr = string.Empty;
                #endregion

                while (ee.MoveNext())
                {
                    dr = (DataRowView)ee.Current;
                    srowId = dr["ID"].ToString();
                    uid = dr["Muid"].ToString();
                    cname = HttpUtility.HtmlEncode(dr["MCname"].ToString());
                    if (Cuid == Convert.ToInt32(dr["Muid"]))
                    {
                        cname = string.Format(ConstConfig.selffmt, cname);
                    }
                    else
                    {
                        cname = string.Format(ConstConfig.otherfmt, cname);
                    }
                    srowId = dr["Id"].ToString();
                    sb.Append(string.Format(ConstConfig.memlistfmt, srowId, uid, cname));
                }
                retStr = sb.ToString();
                return (retStr);
            }
        }

        //从数据库取得一个房间里的全部聊天记录
        protected ICollection DB_GetAllMessage(int RoomID)
        {
            lock (syncRoot)
            {
                DataTable dt = DB_MessageInfoOperation("GETALLMESSAGE", RoomID);
                if (dt == null) { dt = new DataTable(); }
                return (dt.DefaultView);
            }
        }
        private ICollection DB_GetNewMessage(int Rid, int Mid)
        {
            lock (syncRoot)
            {
                ChatRoom room = new ChatRoom(Rid);
                room.MaxMsgId = Mid;
                DataTable dt = DB_MessageInfoOperation("GETNEWMESSAGE", room);
                if (dt == null) { dt = new DataTable(); }
                return (dt.DefaultView);
            }
        }
        //取得最新的一句聊天记录
        protected string DB_GetLastMessage(int Rid, int ChaterUID)
        {
            // Returns the newest record of the room as HTML, but only when another user sent it
            // and it is not the record MemBox last stored for the room. Otherwise it returns an
            // empty string.
            lock (syncRoot)
            {
                string content = string.Empty;
                string strTime = string.Empty;
                string speaker = string.Empty;
                string senderName = string.Empty;
                string toName = string.Empty;
                int lastID = 0;
                int senderID = 0;
                int toID = 0;
                StringBuilder body = new StringBuilder();
                mb = MemBox.GetInstance();
                // MsgLastPoint holds the ID of the last message added through DB_AddMessage.
                // Comparing against it skips a record that has already been pushed.
                int lastPoint = Convert.ToInt32(mb.MsgLastPoint[Rid]);
                DataTable dt = DB_MessageInfoOperation("GETLASTMESSAGE", Rid);
                if (dt != null && dt.Rows.Count > 0)
                {
                    DataRow dr = dt.Rows[0];
                    lastID = Convert.ToInt32(dr["CRID"]);
                    senderID = Convert.ToInt32(dr["SenderUID"]);
                    senderName = HttpUtility.HtmlEncode(dr["SenderCName"].ToString());
                    toID = Convert.ToInt32(dr["TargetUID"]);
                    toName = HttpUtility.HtmlEncode(dr["TargetCName"].ToString());
                    // For example, if record 42 is newest and MsgLastPoint[Rid] is also 42,
                    // nothing is returned. It is also skipped when ChaterUID sent it.
                    if (senderID != ChaterUID && lastID != lastPoint)
                    {
                        if (toID == 0)
                        {
                            speaker = string.Format(ConstConfig.toallprefix, senderName);
                        }
                        else
                        {
                            speaker = string.Format(ConstConfig.towhoprefix, senderName, toName);
                        }
                        content = ChatUtility.GetContent(dr["content"]);
                        DateTime createDate = Convert.ToDateTime(dr["CreateDate"]);
                        strTime = createDate.ToString("yyyy-MM-dd HH:mm:ss");
                        content = speaker + content;
                        body.Append(string.Format(ConstConfig.msg, ConstConfig.userstyle, lastID, content, strTime, senderID));
                    }
                }
                return body.ToString();
            }
        }
        //取得最新的一个聊天记录ID
        protected int DB_GetLastMessageId(int Rid)
        {
            // Returns 0 when the room has no chat records.
            int intLastID = 0;
            DataTable dt = DB_MessageInfoOperation("GETLASTMESSAGE", Rid);
            if (dt != null && dt.Rows.Count > 0)
            {
                intLastID = Convert.ToInt32(dt.Rows[0]["CRID"]);
            }
            return intLastID;
        }
        protected void AlarmChange(object sender, AlarmEventArgs e)
	    {
	    }
	#endregion interface 
        #region IDisposable 成员
 
        /// <summary>
        /// Disposes only the connection left in dbcon by the last operation. Each earlier
        /// connection was already closed after its own query.
        /// </summary>
        public void Dispose()
        {
            if (dbcon != null) { dbcon.Dispose(); }
        }

        #endregion
    }
}
