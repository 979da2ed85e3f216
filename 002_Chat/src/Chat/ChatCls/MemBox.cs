/*
 * Keeps each chat room's members and messages in process memory and renders them as text for
 * polling clients. MemBox is a lazily created singleton whose public Hashtables, keyed by room ID,
 * hold the shared state. Its public methods forward to the protected MB_ methods of MemBoxOperate,
 * and each of those fetches the singleton through GetInstance on every call. Member entries are
 * DataRowView rows keyed by their ID column, and each room's messages sit in a StringCollection in
 * arrival order. Clients pass back the newest member ID and the member count they last saw, and
 * the list methods return an empty string while those still match.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using System.Collections;
using System.Text;
using System.Web;


namespace Chat.ChatCls
{
    /// <summary>
    /// 内存公告牌类
    /// </summary>
    public class MemBoxOperate : IMemBoxOperate, IDisposable
    {
        /// <summary>
        /// Lock object for each instance; because MemBox can only be built as the singleton, every
        /// call made through it shares this one syncRoot.
        /// </summary>
        private object syncRoot;
        /// <summary>
        /// Cached reference to the singleton, reassigned from GetInstance at the start of each MB_
        /// method before any table is read.
        /// </summary>
        private MemBox mb;

        /// <summary>
        /// private对象同步初始化
        /// </summary>
        public MemBoxOperate()
        {
            syncRoot = new object();
        }

        /// <summary>
        /// 获得当前房间在线人数
        /// </summary>
        protected int MB_GetRoomOnline(int Rid)
        {
            mb = MemBox.GetInstance();
            // Convert.ToInt32 turns a missing room entry (null) into 0, so a room with no entry
            // reports zero online users.
            return Convert.ToInt32(mb.RoomsOnlie[Rid]);
        }

        /// <summary>
        /// 获得当前房间的在线人员列表
        /// </summary>
        /// <param name="Rid">房间ID</param>
        protected string MB_GetMemberList1(int Rid, int Cuid, int Lmid, int Mnum)
        {
            lock (syncRoot)
            {
                //预定义
                int Nmid = 0;//最新新来人员ID
                int Lmid1 = Lmid;//之前新来人员ID
                int Mnum1 = 0;//新来人员数量
                int Mnum2 = Mnum;//之前新来人员数量     
                //初始化
                mb = MemBox.GetInstance();
                Hashtable ht1 = (Hashtable)mb.MemberList[Rid];
                // The newest-member ID stays 0 when the room has no NewMember entry.
                if (mb.NewMember[Rid] != null)
                {
                    ChatUser cu = (ChatUser)mb.NewMember[Rid];
                    Nmid = Convert.ToInt32(cu.ID);
                }

                if (ht1 != null)
                {
                    Mnum1 = ht1.Count;
                }
                StringBuilder sb = new StringBuilder();
                // The list is rebuilt only when the client's last-seen newest member ID or member
                // count differs from the current one. For example, a client sending Lmid 12 and
                // Mnum 5 while the room's newest member is 12 with 5 entries gets an empty string.
                // A room with no member table also gives an empty string.
                if ((Lmid1 != Nmid | Mnum2 != Mnum1) && ht1 != null)
                {
                    string mid = string.Empty;
                    string muid = string.Empty;
                    string mcname = string.Empty;
                    DataRowView drv = null;
                    // Hashtable enumeration order is not defined, so items may come out in a
                    // different order from the one in which members joined.
                    IDictionaryEnumerator iEnum = ht1.GetEnumerator();
                    while (iEnum.MoveNext())
                    {
                        mid = iEnum.Key.ToString();
                        drv = (DataRowView)iEnum.Value;
                        muid = drv["MUID"].ToString();
                        mcname = HttpUtility.HtmlEncode(drv["MCName"].ToString());
                        // The current user's own name is wrapped with ConstConfig.selffmt and
                        // every other name with ConstConfig.otherfmt, after HTML-encoding so that
                        // characters in the name appear as text inside the li markup.
                        if (Cuid == Convert.ToInt32(drv["MUID"]))
                        {
                            mcname = string.Format(ConstConfig.selffmt, mcname);
                        }
                        else
                        {
                            mcname = string.Format(ConstConfig.otherfmt, mcname);
                        }
                        // Each member becomes one li element carrying its table key as mid and its
                        // MUID as uid, with mover, mout and mclick wired to its mouse events.
                        sb.Append(string.Format(
                            @"<li class=""memberitem"" mid=""{0}""  uid=""{1}"" onmouseover=""mover(this)"" onmouseout=""mout(this)"" onclick=""mclick(this)"">&nbsp;<img src=""images/avatar.gif"" align=""absmiddle"">{2}</li>",
                            mid, muid, mcname));

                    }
                }
                return sb.ToString();
            }
        }


        /// <summary>
        /// 获得当前房间的在线人员列表
        /// </summary>
        /// <param name="Rid">房间ID</param>
        protected string MB_GetMemberList2(int Rid, int Cuid, int Lmid, int Mnum)
        {
            lock (syncRoot)
            {
                //预定义
                int Nmid = 0;//最新新来人员ID
                int Lmid1 = Lmid;//之前新来人员ID
                int Mnum1 = 0;//新来人员数量
                int Mnum2 = Mnum;//之前新来人员数量     
                //初始化
                mb = MemBox.GetInstance();
                Hashtable ht1 = (Hashtable)mb.MemberList[Rid];
                if (mb.NewMember[Rid] != null)
                {
                    ChatUser cu = (ChatUser)mb.NewMember[Rid];
                    Nmid = Convert.ToInt32(cu.ID);
                }

                if (ht1 != null)
                {
                    Mnum1 = ht1.Count;
                }
                string GetMemberList = string.Empty;
                // Uses the same change test as MB_GetMemberList1, but the output is plain
                // delimited text rather than HTML.
                if ((Lmid1 != Nmid | Mnum2 != Mnum1) && ht1 != null)
                {
                    string mid = string.Empty;
                    string muid = string.Empty;
                    string mcname = string.Empty;
                    DataRowView drv = null;
                    IDictionaryEnumerator iEnum = ht1.GetEnumerator();
                    while (iEnum.MoveNext())
                    {
                        drv = (DataRowView)iEnum.Value;
                        mid = drv["ID"].ToString();
                        muid = drv["MUID"].ToString();
                        mcname = drv["MCName"].ToString();
                        // Skips the caller's own entry and appends ID:MUID:MCName| for each other
                        // member. With rows (3,7,A) and (4,9,B) and Cuid 9, the result is 3:7:A.
                        // Names are not HTML-encoded here.
                        if (Cuid != Convert.ToInt32(drv["MUID"]))
                        {
                            GetMemberList = GetMemberList + mid + ":" + muid + ":" + mcname + "|";
                        }
                    }
                    // Drops the trailing separator left after the last appended member.
                    GetMemberList = GetMemberList.TrimEnd('|');
                }
                return GetMemberList;
            }
        }


        /// <summary>
        /// 返回人员列表是否有调用前的操作
        /// </summary>
        protected string MB_ActionNewMember(int Rid, int Cuid, int Lmid, int Dmid, int Mnum)
        {
            //预定义
            StringBuilder sb = new StringBuilder();
            //字符串对象同步
            lock (syncRoot)
            {
                string username = string.Empty;
                //调用相关站列表内存块
                mb = MemBox.GetInstance();
                //初始化
                int mid = 0;//最新操作人员ID
                int Lmid1 = Lmid;//之前操作人员ID
                // Reports only the single latest member event recorded for the room. Nothing is
                // returned when there is no such event, or when that member is the caller (UserUID
                // equal to Cuid).
                if (mb.NewMember[Rid] != null)
                {
                    ChatUser cu = (ChatUser)mb.NewMember[Rid];
                    mid = Convert.ToInt32(cu.ID);
                    username = string.Format(ConstConfig.otherfmt, HttpUtility.HtmlEncode(Convert.ToString(cu.UserName)));
                    if (Cuid != cu.UserUID)
                    {
                        if (mb.NewMemberAction[Rid] != null)
                        {
                            string Action = mb.NewMemberAction[Rid].ToString();
                            // For Add, the new member's li markup is prefixed with AddMember-
                            // unless the client already saw this member ID as Lmid. The name
                            // always uses otherfmt, because the caller's own events are filtered
                            // out above.
                            if (Action == "Add")
                            {
                                if (Lmid1 != mid)
                                {
                                    sb.Append("AddMember-");
                                    sb.Append(string.Format(
                                        @"<li class=""memberitem"" mid=""{0}""  uid=""{1}"" onmouseover=""mover(this)"" onmouseout=""mout(this)"" onclick=""mclick(this)"">&nbsp;<img src=""images/avatar.gif"" align=""absmiddle"">{2}</li>",
                                        cu.ID, cu.UserUID, username));
                                }
                            }
                            else if (Action == "Del")
                            {
                                // For Del, the output is DelMember- followed by the stored member
                                // ID (for example DelMember-12), produced whenever the Dmid
                                // argument differs from Lmid.
                                if (Dmid != Lmid1)
                                {
                                    sb.Append("DelMember-");
                                    sb.Append(mid);
                                }
                            }
                        }
                    }

                }
            }
            // The builder is local to this call, so returning it after the lock is released
            // exposes nothing shared.
            return sb.ToString();
        }

        /// <summary>
        /// 获得最新信息
        /// </summary>
        protected string MB_GetLastMessage(int RoomID, long ClientMsgID)
        {
            lock (syncRoot)
            {
                string lastMessage = string.Empty;
                mb = MemBox.GetInstance();
                //初始化
                ChatMessage cmt = (ChatMessage)mb.NewMessage[RoomID];
                if (cmt != null)
                {
                    // A message's server-side token is its ID plus its sender UID; for example, ID
                    // 40 from sender 7 gives 47. A client passing 47 gets an empty string, and any
                    // other value returns the content. NewMessage holds only one latest message
                    // per room.
                    long ServerMsgID = cmt.ID + cmt.SenderUID;
                    if (ServerMsgID != ClientMsgID)
                    {
                        lastMessage = cmt.Content;
                    }
                }
                return lastMessage;
            }
        }

        /// <summary>
        /// 获得消息墙
        /// </summary>
        protected string MB_GetMessageList(int Rid)
        {
            lock (syncRoot)
            {
                //预定义
                StringBuilder sb = new StringBuilder();
                //初始化
                mb = MemBox.GetInstance();
                //消息列表队列
                StringCollection sc = (StringCollection)mb.MessageList[Rid];
                // A room with no messages yet yields an empty string. Otherwise all stored strings
                // are joined in insertion order with no separator.
                if (sc == null) return string.Empty;
                //循环
                foreach (string st in sc)
                {
                    sb.Append(st);
                }
                return sb.ToString();
            }
        }

        /// <summary>
        /// 增加新信息
        /// </summary>
        public bool MB_AddMessage(ChatMessage aChatMessage)
        {
            lock (syncRoot)
            {
                mb = MemBox.GetInstance();
                StringCollection ArrayMessage = (StringCollection)mb.MessageList[aChatMessage.MID];
                // The first message for a room creates its collection, and later messages append
                // to that same collection, keyed by the message's MID.
                if (ArrayMessage == null)
                {
                    ArrayMessage = new StringCollection();
                    ArrayMessage.Add(aChatMessage.Content);
                }
                else
                {
                    ArrayMessage.Add(aChatMessage.Content);
                }
                // Writing the collection back matters only for a newly created one; for an
                // existing collection it stores the same reference again.
                mb.MessageList[aChatMessage.MID] = ArrayMessage;
                return true;
            }
        }

        /// <summary>
        /// 增加新用户
        /// </summary>
        public bool MB_AddMember(int rid, DataRowView drv)
        {
            lock (syncRoot)
            {
                // Members are keyed by the row's ID column converted to int, so adding a row with
                // an existing ID replaces the earlier row.
                int Uid = Convert.ToInt32(drv["ID"]);
                mb = MemBox.GetInstance();
                Hashtable MemberList = (Hashtable)mb.MemberList[rid];
                if (MemberList != null)
                {
                    MemberList[Uid] = drv;
                    mb.MemberList[rid] = MemberList;
                }
                else
                {
                    MemberList = new Hashtable();
                    MemberList[Uid] = drv;
                    mb.MemberList[rid] = MemberList;
                }
                return true;
            }
        }

        /// <summary>
        /// 删除消息
        /// </summary>
        public bool MB_DelMessage(int rid, string message)
        {
            lock (syncRoot)
            {
                mb = MemBox.GetInstance();
                StringCollection ArrayMessage = (StringCollection)mb.MessageList[rid];
                if (ArrayMessage != null)
                {
                    // StringCollection.Remove deletes only the first entry whose text equals
                    // message exactly. A missing message or room changes nothing, and true is
                    // still returned.
                    ArrayMessage.Remove(message);
                    mb.MessageList[rid] = ArrayMessage;
                }
                return true;
            }
        }

        /// <summary>
        /// 删除用户
        /// </summary>
        public bool MB_DelMember(int rid, ChatUser aChatUser)
        {
            lock (syncRoot)
            {
                // Removal uses aChatUser.ID, which must match the ID column used as the key in
                // MB_AddMember; any other value leaves the table unchanged.
                int Uid = aChatUser.ID;
                mb = MemBox.GetInstance();
                Hashtable MemberList = (Hashtable)mb.MemberList[rid];
                if (MemberList != null)
                {
                    MemberList.Remove(Uid);
                    mb.MemberList[rid] = MemberList;
                }
                return true;
            }
        }

        /// <summary>
        /// 删除聊天室公告牌数据
        /// </summary>
        public bool MB_ClearMemBox(int rid)
        {
            lock (syncRoot)
            {
                mb = MemBox.GetInstance();
                // Removes the room's entries from six tables, while RoomsOnlie and NewMemberAction
                // keep theirs. Hashtable.Remove on a missing key does nothing.
                mb.MsgInitPoint.Remove(rid);
                mb.MsgLastPoint.Remove(rid);
                mb.NewMessage.Remove(rid);
                mb.MessageList.Remove(rid);
                mb.MemberList.Remove(rid);
                mb.NewMember.Remove(rid);
                return true;
            }
        }
        #region IDisposable 成员

        public void Dispose()
        {
            // No resources are held, so Dispose only suppresses finalization.
            GC.SuppressFinalize(this);
        }

        #endregion
    }

    /// <summary>
    /// 内存公告栏
    /// </summary>
    public class MemBox : MemBoxOperate, IMemBox, IDisposable
    {
        /// <summary>
        /// 房间在线列表
        /// </summary>
        public Hashtable RoomsOnlie;

        /// <summary>
        /// 成员列队
        /// </summary>
        public Hashtable MemberList;

        /// <summary>
        /// 新成员
        /// </summary>
        public Hashtable NewMember;

        /// <summary>
        /// 新成员状态
        /// </summary>
        public Hashtable NewMemberAction;

        /// <summary>
        /// 初始消息点位置列队(最旧消息)
        /// </summary>
        public Hashtable MsgInitPoint;

        /// <summary>
        /// 最后消息点位置列队(最新消息)
        /// </summary>
        public Hashtable MsgLastPoint;

        /// <summary>
        /// 新消息列队对象
        /// </summary>
        public Hashtable NewMessage;

        /// <summary>
        /// 消息列队对象
        /// </summary>
        public Hashtable MessageList;

        /// <summary>
        /// MemBox单件对象
        /// </summary>
        private static MemBox mb;

        /// <summary>
        /// 房间个数
        /// </summary>
        private int _roomscount;

        /// <summary>
        /// private构造函数
        /// </summary>
        private MemBox()
        {
            // All eight tables start empty.
            MsgInitPoint = new Hashtable();
            MsgLastPoint = new Hashtable();
            RoomsOnlie = new Hashtable();
            MessageList = new Hashtable();
            MemberList = new Hashtable();
            NewMember = new Hashtable();
            NewMemberAction = new Hashtable();
            NewMessage = new Hashtable();
        }

        /// <summary>
        /// 获得MemBox单件
        /// </summary>
        public static MemBox GetInstance()
        {
            // Creates the shared instance on the first call; every later call returns the same
            // object, so all rooms share these tables.
            if (mb == null)
            {
                mb = new MemBox();
            }
            return mb;
        }

        /// <summary>
        /// 房间个数
        /// </summary>
        public int RoomsCount
        {
            get { return _roomscount; }
            set { _roomscount = value; }
        }

        /// <summary>
        /// 增加新消息
        /// </summary>
        public bool AddMessage(ChatMessage aChatMessage)
        {
            return MB_AddMessage(aChatMessage);
        }

        /// <summary>
        /// 增加新用户
        /// </summary>
        public bool AddMember(int rid, DataRowView drv)
        {
            return MB_AddMember(rid, drv);
        }

        /// <summary>
        /// 删除消息
        /// </summary>
        public bool DelMessage(int rid, string message)
        {
            return MB_DelMessage(rid, message);
        }

        /// <summary>
        /// 删除用户
        /// </summary>
        public bool DelMember(int rid, ChatUser aChatUser)
        {
            return MB_DelMember(rid, aChatUser);
        }

        /// <summary>
        /// 生成GUID字符串
        /// </summary>
        public string Uguid
        {
            // Each read returns a new, different GUID string.
            get { return Guid.NewGuid().ToString(); }
        }

        /// <summary>
        /// 获得房间在线人数
        /// </summary>
        public int GetRoomOnline(int rid)
        {
            return MB_GetRoomOnline(rid);
        }

        /// <summary>
        /// 在线成员列表
        /// </summary>
        public string strMemberList1(int rid, int cuid, int cmid, int mnum)
        {
            // cmid is the newest member ID the client last saw, and mnum is the member count it
            // last saw.
            return MB_GetMemberList1(rid, cuid, cmid, mnum);
        }

        /// <summary>
        /// 在线成员列表
        /// </summary>
        public string strMemberList2(int rid, int cuid, int cmid, int mnum)
        {
            return MB_GetMemberList2(rid, cuid, cmid, mnum);
        }

        /// <summary>
        /// 操作新从内存中操作人员的情况
        /// </summary>
        public string strActionMember(int rid, int cuid, int cmid, int Dmid, int mnum)
        {
            return MB_ActionNewMember(rid, cuid, cmid, Dmid, mnum);
        }

        /// <summary>
        /// 最新消息
        /// </summary>
        public string strLastMessage(int id, long cmid)
        {
            // cmid is compared with the latest message's ID plus its sender UID.
            return MB_GetLastMessage(id, cmid);
        }

        /// <summary>
        /// 消息墙使用高速读消息数据方法
        /// </summary>
        public string strMessageList(int rid)
        {
            return MB_GetMessageList(rid);
        }

        /// <summary>
        /// 删除聊天室公告牌数据
        /// </summary>
        public bool ClearMemBox(int rid)
        {
            return MB_ClearMemBox(rid);
        }
    }
}
