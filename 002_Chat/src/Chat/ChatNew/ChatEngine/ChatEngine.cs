/*
 * Keeps in-memory state for meeting chat rooms and for one-to-one chats inside a meeting, and
 * renders it as HTML fragments for clients that poll. Users are keyed as "room,id" in users, and
 * pings marks which keys are online. Group messages and notices go into chat as '#'-separated
 * records, and pairwise ones go into personChat. Callers set room, muid and recordNum, call
 * RoomChatCount or RoomPensonChatCount to rebuild roomChat, and then read BufferText or
 * PersonBufferText for the entries past recordNum. One-to-one invitations are tracked in four
 * message boxes of "mid,target,sender" entries chosen by a type string, while perChatMemNum counts
 * how many of a pair are in each chat so that the pair's history can be cleared once the count
 * reaches zero.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Collections;
using System.Collections.Specialized;

namespace Chat.ChatNew.ChatEngine
{
    public class ChatEngine : IChatEngine
    {
        #region 变量定义
        /// <summary>
        /// Message-box entry of meeting id, target and sender, comma-separated; the order matters
        /// because lookups read items[1] as the target and items[2] as the sender.
        /// </summary>
        private const string megboxfmt = "{0},{1},{2}";
        /// <summary>
        /// Group record room#userid#name#text#time; server notices use "server" as userid, an empty
        /// name and an empty time. The text may itself contain '#', and readers join it back
        /// together.
        /// </summary>
        private const string chatboxfmt      = "{0}#{1}#{2}#{3}#{4}";
        /// <summary>
        /// One-to-one record mid#sender#target#name#text#time; notices put "server" in the name
        /// slot and leave the time empty.
        /// </summary>
        private const string personchatboxfmt = "{0}#{1}#{2}#{3}#{4}#{5}";
        /// <summary>
        /// Rendering templates for a server notice, another user's message and the current user's
        /// own message; PersonBufferText later looks for these CSS class names to set lastRecord.
        /// </summary>
        private const string txtfmt_sv       = "<dt class=servermsg>{0}</dt>";
        private const string txtfmt_ot       = "<dt class=usermsg_ot>【{0}】{1}</dt><dd>{2}</dd>";
        private const string txtfmt_sf       = "<dt class=usermsg_sf>【{0}】{1}</dt><dd>{2}</dd>";
        /// <summary>
        /// Notice templates take an already escaped user name and an HH:mm:ss time; &amp;nbsp; is
        /// emitted raw, so notice text is not escaped again when it is rendered.
        /// </summary>
        private const string joinedfmt       = "【{0}】进入会议&nbsp;&nbsp;{1}";
        private const string exitroomfmt     = "【{0}】退出会议&nbsp;&nbsp;{1}";
        private const string pri_setfmt      = "【{0}】发起请求，并进入&nbsp;&nbsp;{1}";
        private const string pri_acceptfmt   = "【{0}】接受请求，并进入&nbsp;&nbsp;{1}";
        private const string pri_exitfmt     = "【{0}】退出&nbsp;&nbsp;{1}";
        private const string pri_chatrefusefmt = "【{0}】拒绝你的请求&nbsp;&nbsp;{1}";
        private const string userlistfmt     = "<li onmouseover='mouseover(this)' onmouseout='mouseout(this)' onclick='userclick(this)'>{0}</li>";
        /// <summary>
        /// Maps "room,id" to the user's display name; no method of this class removes a key, so a
        /// name stays registered after its user leaves the room.
        /// </summary>
        private Hashtable users = new Hashtable();
        /// <summary>
        /// Group records of every room in arrival order, in the chatboxfmt layout.
        /// </summary>
        private StringCollection chat = new StringCollection();
        /// <summary>
        /// Online keys in the same "room,id" form; StringCollection allows duplicates, and Remove
        /// drops only the first match.
        /// </summary>
        private StringCollection pings = new StringCollection();//用户在线标记
        /// <summary>
        /// One-to-one records of every meeting and pair, in the personchatboxfmt layout.
        /// </summary>
        private StringCollection personChat = new StringCollection();  //一对一
        private StringCollection megbox1 = new StringCollection();
        private StringCollection megbox2 = new StringCollection();
        private StringCollection megbox3 = new StringCollection();
        private StringCollection megbox4 = new StringCollection();
        /// <summary>
        /// Maps "mid,initiator,target" to how many of the pair are in that chat: set stores 1,
        /// accept raises it to 2, each exit lowers it, and 0 leads to cleanup.
        /// </summary>
        private Hashtable perChatMemNum = new Hashtable();
        /// <summary>
        /// Keyed by sender; AddAoCount adds a key and ExitChatPerson removes it when that sender
        /// leaves a chat it started.
        /// </summary>
        private Hashtable anyone = new Hashtable();
        /// <summary>
        /// Last list built by a count call and shared by the group and one-to-one views; it is null
        /// until the first such call.
        /// </summary>
        private StringCollection _roomchat;
        /// <summary>
        /// Number of rendered entries the client already holds; both buffer properties start
        /// reading at this index.
        /// </summary>
        private int _recordNum;
        private string _lastRecord;
        private int _room;
        private int _muid;
        private int _target;
        private int _sender;        
        /// <summary>
        /// Taken by Ping and ExitRoom while they change pings.
        /// </summary>
        private object syncRoot = new object(); //锁
        #endregion
        #region 构造函数
        /// <summary>
        /// Reassigns every collection to a fresh empty instance, so a new engine starts with no
        /// users, records or pending boxes.
        /// </summary>
        public ChatEngine()
        {
            users = new Hashtable();   //Server上存储的用户名
            chat = new StringCollection(); //群聊服务器信息
            pings = new StringCollection();
            personChat = new StringCollection(); //个人聊天服务器信息
            megbox1 = new StringCollection();
            megbox2 = new StringCollection();
            megbox3 = new StringCollection();
            megbox4 = new StringCollection();
            perChatMemNum = new Hashtable();
            anyone = new Hashtable();
        }
        #endregion
        #region
        public StringCollection roomChat
        {
            get
            {
                return _roomchat;
            }
            set
            {
                _roomchat = value;
            }
        }
        public int recordNum
        {
            get
            {
                return _recordNum;
            }
            set
            {
                _recordNum = value;
            }
        }
        /// <summary>
        /// Set by PersonBufferText to "other", "self" or "server" after each read; it stays
        /// unchanged if the last entry matches none of them.
        /// </summary>
        public string lastRecord
        {
            get
            {
                return _lastRecord;
            }
            set
            {
                _lastRecord = value;
            }
        }
        /// <summary>
        /// room and muid select the current user for RoomChatCount and the room for UserList, so
        /// set them before reading those properties.
        /// </summary>
        public int room
        {
            get
            {
                return _room;
            }
            set
            {
                _room = value;
            }
        }
        public int muid
        {
            get
            {
                return _muid;
            }
            set
            {
                _muid = value;
            }
        }
        public int target
        {
            get {
                return _target;
            }
            set
            {
                _target = value;
            }
        }
        public int sender
        {
            get
            {
                return _sender;
            }
            set
            {
                _sender = value;
            }
        }
        #endregion
        #region ChatHub中的评价
        public bool GuidExists(string guid)  //检查指定的用户是否存在
        {
            return users.ContainsKey(guid);
        }
        /// <summary>
        /// Linear search over the names of every room, so the same name registered in any room
        /// counts.
        /// </summary>
        public bool UserExists(string user) //检查指定的用户是否存在
        {
            return users.ContainsValue(user);
        }
        /// <summary>
        /// Exact match on the full "room,id" key.
        /// </summary>
        public bool PingExists(string guid)
        {
            return pings.Contains(guid);
        }
        /// <summary>
        /// Adds without checking, so pinging an online key twice leaves two entries.
        /// </summary>
        public void Ping(string guid)
        {
            lock (syncRoot)
            {
                pings.Add(guid);
            }
        }
        /// <summary>
        /// Escapes &amp; first so the entities produced by the later replacements are not escaped a
        /// second time; null passes through. Example: a&lt;b&amp;c becomes a&amp;lt;b&amp;amp;c.
        /// </summary>
        private static string HtmlText(string value)
        {
            if (value == null) return value;
            return value.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("\"", "&quot;");
        }
        #endregion
        #region ChatMessage 群聊消息处理
        /// <summary>
        /// Names of every registered key across all rooms, online or not, in the hash table's own
        /// order.
        /// </summary>
        public string[] Users  //得到所有用户
        {
            get
            {
                string[] list = new string[users.Count];
                users.Values.CopyTo(list, 0);//取出hash中存储的用户名
                return list;
            }
        }
        /// <summary>
        /// Hashtable.Add throws ArgumentException if this sender is already present.
        /// </summary>
        public void AddAoCount(string sender)
        {
            anyone.Add(sender, "anyone");          
        }
        /// <summary>
        /// Stores a group message only if "room,guid" is online; otherwise the text is silently
        /// dropped. datetime must parse as a date and is cut to HH:mm:ss, and the sender's name is
        /// copied from users into the record.
        /// </summary>
        public void AddText(string guid, string text, int room, string datetime)
        {
            StringBuilder str = new StringBuilder();
            str.Append(Convert.ToString(room));
            str.Append(",");
            str.Append(guid);
            string idx = str.ToString();
            if (pings.Contains(idx))
            {
                DateTime dt = Convert.ToDateTime(datetime);
                datetime = dt.ToString("HH:mm:ss");
                chat.Add(string.Format(chatboxfmt, room, guid, users[idx].ToString(), text, datetime));
            }
        }
        /// <summary>
        /// Rebuilds roomChat from chat for the current room and user and returns its length; the
        /// key "room,muid" must be registered, because its name is read before the loop.
        /// </summary>
        public int RoomChatCount
        {
            get
            {
                StringCollection tempchat = new StringCollection();
                string room1 = Convert.ToString(room);
                string muid1 = Convert.ToString(muid);
                StringBuilder bld = new StringBuilder();
                bld.Append(room1);
                bld.Append(","); 
                bld.Append(muid1);//串联成房间号，guid号格式id
                string idx = bld.ToString();//得到自身的id
                string name=users[idx].ToString();//取出当前用户的名字 
                foreach (string str in chat)
                {
                    // Example: "5#12#u#a#b#10:00:00" splits into six parts, so the name is
                    // temp[2], the time is temp[5], and the text joins temp[3] and temp[4] back
                    // into "a#b".
                    string[] temp = str.Split('#');//对群聊服务器数据进行分割
                    // Records written by the current user get the self style.
                    if (temp[0] == room1  & temp[1] == muid1)
                    {                        
                        tempchat.Add(string.Format(txtfmt_sf, HtmlText(temp[2]), HtmlText(temp[temp.Length - 1]), HtmlText(string.Join("#", temp, 3, temp.Length - 4))));                   
                    }
                    else if (temp[0] == room1 & temp[1] != muid1 & temp[1] != "server")
                    {
                        // Messages from other users of the same room get the other style.
                        tempchat.Add(string.Format(txtfmt_ot, HtmlText(temp[2]), HtmlText(temp[temp.Length - 1]), HtmlText(string.Join("#", temp, 3, temp.Length - 4))));
                    }
                    else if (temp[0] == room1 & temp[1] == "server")
                    {
                        // Server notices carry their text in temp[3] and are not escaped again,
                        // because the user name inside was escaped when the notice was built.
                        tempchat.Add(string.Format(txtfmt_sv,temp[3]));//txtfmt_sv中一个{},无后面变量
                    }
                }
               // Overwrites the shared roomChat, so BufferText reads this list until another count
               // call replaces it.
               roomChat=tempchat;
               return tempchat.Count;
            }
        }
        /// <summary>
        /// Concatenates the roomChat entries from recordNum onward; with 10 entries and recordNum 7
        /// it returns entries 7, 8 and 9, and a recordNum at or past the count yields an empty
        /// string.
        /// </summary>
        public string BufferText
        {
            get
            {
                StringCollection temp = new StringCollection();
                temp = roomChat;
                StringBuilder bld = new StringBuilder();
                for (int i = recordNum; i < temp.Count; i++)
                {
                    bld.Append(temp[i]);
                }
                return bld.ToString();
            }
        }
        /// <summary>
        /// 增加用户（AddUser）操作发生在
        /// 1、加载聊天页面
        /// </summary>
        /// <param name="id"></param>
        /// <param name="user"></param>
        /// <param name="room"></param>
        public void AddUser(string id, string user,int room) //会议内
        {
            // The key is "room,id". A repeated call keeps the first name but still adds another
            // ping and another join notice.
            StringBuilder bld = new StringBuilder(); //构造字符串
            bld.Append(room); //room 为会议号
            bld.Append(",");
            bld.Append(id);//guid ，对应的是 UID及tag值
            string guid = bld.ToString(); 
            if (!GuidExists(guid))
            {
                users.Add(guid, user);
            }
            pings.Add(guid); //自动添加至在线成员中
            DateTime joindt = DateTime.Now;
            string datetime = joindt.ToString("HH:mm:ss");
            //加入群聊进入通知
            chat.Add(string.Format(chatboxfmt, room, "server", "", string.Format(joinedfmt, HtmlText(user), datetime), "")); 
        }
        /// <summary>
        /// Builds list items for the online users of the current room; the "room," prefix test
        /// stops room 5 from matching keys of room 51.
        /// </summary>
        public string UserList  //返回的群聊中的在线成员列表id+名称
        {
            get
            {
                StringBuilder output = new StringBuilder();
                ArrayList al = new ArrayList(users.Keys);
                // Keys sort as strings, so "5,10" comes before "5,9".
                al.Sort();
                foreach (string guid in al)
                {
                    if (guid.StartsWith(Convert.ToString(room) + ",") && pings.Contains(guid))//对userHash表中的键进行循环，表明会议已经创建
                    {
                        string[] mid =guid.Split(',');
                        string muid = mid[1];//得到guid格式为id,tag
                        // The id after the comma and the escaped name fill
                        // ConstConfig.userlistfmt.
                        output.Append(String.Format(ConstConfig.userlistfmt, muid, HtmlText(Convert.ToString(users[guid]))));
                    }
                }
                return output.ToString();
            }
        }
        /// <summary>
        /// Uses the same filter as UserList but for the given room, and counts only online keys.
        /// </summary>
        public int RoomUsersCount(int room)
        {
            StringBuilder bld = new StringBuilder();
            ArrayList al = new ArrayList(users.Keys);
            int userCount = 0;
            foreach (string guid in al)
            {
                if (guid.StartsWith(Convert.ToString(room) + ",") && pings.Contains(guid))
                {
                    userCount = userCount + 1;
                }
            }
            return userCount;
        }
        /// <summary>
        /// guid is the full "room,id" key, while mid only picks the room that receives the exit
        /// notice. Nothing happens if the key is offline, and an online key must still have a
        /// registered name.
        /// </summary>
        public void ExitRoom(int mid,string guid)  //退出会议
        {
            lock (syncRoot)
            {
                if (pings.Contains(guid))
                {
                    DateTime exitdt = DateTime.Now;
                    string datetime = exitdt.ToString("HH:mm:ss");
                    chat.Add(string.Format(chatboxfmt, mid, "server", "", string.Format(exitroomfmt, HtmlText(users[guid].ToString()), datetime), "")); //加入群聊退出通知
                    // Removes one ping entry, so a key that was pinged twice stays online.
                    pings.Remove(guid);
                }
            }
        }
        #endregion
        #region  PersonChatMessage
        /// <summary>
        /// Rebuilds roomChat with the records between sender and target in either direction and
        /// returns its length; the sender's own messages get the self style.
        /// </summary>
        public int RoomPensonChatCount(string room,string target,string sender)
        {
            StringCollection tempchat = new StringCollection();
            foreach (string str in personChat)
            {                
                // Example: "3#7#9#u#hi#10:00:00" has six parts; the name is temp[3], the time is
                // temp[5], and the text is temp[4] joined on its own.
                string[] temp = str.Split('#');//对twoPeopleChat中是数据进行分割为房间号，发起，接受者，文本时间
                if ((temp[0] == room && temp[1] == sender && temp[2] == target && temp[3] != "server") )//自己发送
                {
                    string addStr = string.Format(txtfmt_sf, HtmlText(temp[3]), HtmlText(temp[temp.Length - 1]), HtmlText(string.Join("#", temp, 4, temp.Length - 5)));
                    // Identical rendered lines, such as the same text sent twice within one
                    // second, appear only once.
                    if (tempchat.IndexOf(addStr) == -1)
                    {
                        tempchat.Add(addStr);
                    }
                }
                else if (temp[0] == room && temp[1] == target && temp[2] == sender && temp[3] != "server")//别人发送
                {
                    string addStr = string.Format(txtfmt_ot, HtmlText(temp[3]), HtmlText(temp[temp.Length - 1]), HtmlText(string.Join("#", temp, 4, temp.Length - 5)));
                    if (tempchat.IndexOf(addStr) == -1)
                    {
                        tempchat.Add(addStr);
                    }
                }
                else if ((temp[0] == room && temp[1] == sender && temp[2] == target && temp[3] == "server")
                    || (temp[0] == room && temp[1] == target && temp[2] == sender && temp[3] == "server"))
                {
                    // Notices from either direction are added without the duplicate check, and
                    // their text is temp[4].
                    tempchat.Add(string.Format(txtfmt_sv, temp[4]));
                }
            }
            roomChat = tempchat;
            return tempchat.Count;
        }
        /// <summary>
        /// Works like BufferText but also records in lastRecord whether the newest entry is the
        /// other user's, the user's own or a notice. roomChat must hold at least one entry, because
        /// the last one is read even when recordNum is past it.
        /// </summary>
        public string PersonBufferText
        {
            get
            {
                StringCollection temp = new StringCollection();
                temp = roomChat;
                StringBuilder bld = new StringBuilder();
                int i = recordNum;
                for (i = recordNum; i < temp.Count; i++)
                {
                    bld.Append(temp[i]);
                }
                string tempstr = temp[temp.Count - 1];
                if (tempstr.Contains("class=usermsg_ot"))
                {
                    lastRecord = "other";
                }
                else if (tempstr.Contains("class=usermsg_sf"))
                {
                    lastRecord = "self";
                }
                else if (tempstr.Contains("class=servermsg"))
               {
                    lastRecord = "server";
                }
                return bld.ToString();
            }
        }
        /// <summary>
        /// 增加个人聊天的Text文本信息
        /// </summary>
        /// <param name="mid"></param>
        /// <param name="target"></param>
        /// <param name="sender"></param>
        /// <param name="text"></param>
        /// <param name="datetime"></param>
        public void AddPersonText(string mid, string target, string sender,string text, string datetime)
        {
            StringBuilder guidChat = new StringBuilder();
            StringBuilder bld = new StringBuilder();
            bld.Append(mid);
            bld.Append(",");
            bld.Append(sender);
            DateTime dt = Convert.ToDateTime(datetime);
            datetime = dt.ToString("HH:mm:ss");
            // The sender's name is looked up under "mid,sender", which must already be registered;
            // the time is parsed and cut to HH:mm:ss.
            personChat.Add(string.Format(personchatboxfmt, mid, sender, target, users[bld.ToString()].ToString(), text, datetime));
        }
        /// <summary>
        /// 从个人聊天中删除相关聊天信息
        /// </summary>
        /// <param name="mid"></param>
        /// <param name="target"></param>
        /// <param name="sender"></param>
        /// <returns></returns>
        private bool RemovePensonChat(string mid ,string target, string sender)
        {
            StringBuilder bld1 = new StringBuilder();//对话框中信息的保存
            StringBuilder bld2 = new StringBuilder();//对话框状态的记录
            StringBuilder bld3 = new StringBuilder();//对话状态的记录
            bld1.Append(mid);
            bld1.Append(",");
            bld1.Append(target);
            bld1.Append(",");
            bld1.Append(sender);

            bld2.Append(mid);
            bld2.Append(",");
            bld2.Append(sender);
            bld2.Append(",");
            bld2.Append(target);
            
            bld3.Append(mid);
            bld3.Append(",");
            bld3.Append(sender);
            bld3.Append(",");
            bld3.Append(sender);
            bld3.Append(",");
            bld3.Append(target);
            // Rebuilds personChat, keeping records of other meetings and of other pairs in this
            // meeting; records of this pair in either direction, notices included, are dropped.
            // The result is always true.
            StringCollection tempstr = new StringCollection();
            foreach (string str in personChat)
            {
                string[] temp = str.Split('#');
                if (temp[0] != mid)
                {
                    tempstr.Add(str);
                }
                else
                {
                    if (!((temp[1] == sender && temp[2] == target) || (temp[1] == target && temp[2] == sender)))
                    {
                        tempstr.Add(str);
                    }                   
                }
            }
            personChat = tempstr;
            return true;
        }  
        /// <summary>
        /// Searches box 2, then box 3, then box 4 for the first entry whose target equals muid and
        /// returns "1,mid,sender"; box 1 is not searched, and no match gives "0,0,0".
        /// </summary>
        public string MsgMusic(string muid)
        {
            StringCollection megbox = new StringCollection();
            bool isFound = false;
            string outString = "0,0,0";
            megbox = megbox2;
            foreach (string item in megbox)
            {
                string[] items = item.Split(',');
                if (items[1] == muid)
                {
                    outString = "1," + items[0] + "," + items[2];
                    isFound = true;
                    break;
                }
            }
            if (!isFound)
            {
                megbox = megbox3;
                foreach (string item in megbox)
                {
                    string[] items = item.Split(',');
                    if (items[1] == muid)
                    {
                        outString = "1," + items[0] + "," + items[2];
                        isFound = true;
                        break;
                    }
                }
            }
            if (!isFound)
            {
                megbox = megbox4;
                foreach (string item in megbox)
                {
                    string[] items = item.Split(',');
                    if (items[1] == muid)
                    {
                        outString = "1," + items[0] + "," + items[2];
                        isFound = true;
                        break;
                    }
                }
            }
            return outString;
        }
        /// <summary>
        /// Uses the same result format as MsgMusic but looks only in box 2.
        /// </summary>
        public string MsgMusic2(string muid)
        {
            StringCollection megbox = new StringCollection();
            string outString = "0,0,0";
            megbox = megbox2;
            foreach (string item in megbox)
            {
                string[] items = item.Split(',');
                if (items[1] == muid)
                {
                    outString = "1," + items[0] + "," + items[2];
                    break;
                }
            }
            return outString;
        }
        /// <summary>
        /// type picks a box as SetChatMsg does. For the three named types, mid is replaced by the
        /// meeting of the box's first entry whenever that box is not empty, while the default box
        /// keeps the caller's mid.
        /// </summary>
        public string MsgBox(string mid, string muid, string type)
        {
            StringCollection megbox = new StringCollection();
            string[] tempStr;
            string outString = string.Empty;
            switch (type)
            {
                case "mireMexOnline":
                    {
                        megbox = megbox2;
                        if (megbox.Count > 0)
                        {
                            tempStr = megbox[0].Split(',');
                            mid = tempStr[0];
                        }
                        break;

                    }
                case "WebService-Xs":
                    {
                        megbox = megbox3;
                        if (megbox.Count > 0)
                        {
                            tempStr = megbox[0].Split(',');
                            mid = tempStr[0];
                        }
                        break;
                    }
                case "WebService-Js":
                    {
                        megbox = megbox4;
                        if (megbox.Count > 0)
                        {
                            tempStr = megbox[0].Split(',');
                            mid = tempStr[0];
                        }
                        break;
                    }
                default:
                    {
                        megbox = megbox1;
                        break;
                    }
            }
            // An empty box gives "0,abc"; a non-empty box with no entry for this mid and muid
            // gives an empty string.
            if (megbox.Count == 0)
            {
                outString = "0,abc";
            }
            else
            {
                foreach (string item in megbox)
                {
                    // Example: box 2 holds "3,9,7" and muid is "9". mid becomes "3", the entry
                    // matches, and the result is "1,7," followed by the name stored under "3,7".
                    string[] items = item.Split(',');
                    if (items[0] == mid && items[1] == muid)
                    {
                        StringBuilder bld = new StringBuilder();
                        bld.Append("1");//收到对话框请求 
                        bld.Append(",");
                        bld.Append(items[2]);
                        bld.Append(",");
                        StringBuilder guid = new StringBuilder();
                        guid.Append(mid);
                        guid.Append(",");
                        guid.Append(items[2]);
                        // An unknown sender is named through UserFunction.CTo_CName, so items[2]
                        // must parse as an int; the sender is then registered and marked online.
                        if (!GuidExists(guid.ToString()))
                        {
                            GARRAVEX.UserConn.UserFunction userFunction = new GARRAVEX.UserConn.UserFunction();
                            string name = userFunction.CTo_CName(Convert.ToInt32(items[2]));
                            users.Add(guid.ToString(), name);
                            pings.Add(guid.ToString());   //自动添加至在线成员中
                        }
                        bld.Append(users[guid.ToString()]);//得到发起者的姓名,users用guid::string存储的
                        outString = bld.ToString();
                        break;
                    }
                }
            }
            return outString;
        }     
         /// <summary>
         /// sendid is "mid,target,sender", recid is "mid,sender,target" and tgGuid is "mid,sender".
         /// If the sender is unknown, it is registered under senderCN before its notice is written.
         /// </summary>
         public void LoginChatPerson(string mid, string target, string sender, string senderCN, string action)//发起聊天请求
         {
             StringBuilder sendid = new StringBuilder();
             StringBuilder recid = new StringBuilder();
             sendid.Append(mid);
             sendid.Append(",");
             sendid.Append(target);
             sendid.Append(",");
             sendid.Append(sender);
             recid.Append(mid);
             recid.Append(",");
             recid.Append(sender);
             recid.Append(",");
             recid.Append(target);
             string reqGuid = sendid.ToString();
             string targetGuid = recid.ToString();
             StringBuilder tempstr = new StringBuilder();
             tempstr.Append(mid);
             tempstr.Append(",");
             tempstr.Append(sender);
             string tgGuid = tempstr.ToString();
             DateTime dt = DateTime.Now;
             string datetime = dt.ToString("HH:mm:ss");
             switch (action)
             {
                 // Starting a chat clears any old history of the pair and sets the count under
                 // "mid,sender,target" to 1.
                 case "set":
                     {
                         RemovePensonChat(mid, target, sender);
                         if (!GuidExists(tgGuid))
                         {
                             users.Add(tgGuid, senderCN); ;
                             pings.Add(tgGuid);   //自动添加至在线成员中
                         }
                         personChat.Add(string.Format(personchatboxfmt, mid,sender, target,
                                    "server", string.Format(pri_setfmt, HtmlText(users[tgGuid].ToString()), datetime), ""));
                         if (perChatMemNum.ContainsKey(targetGuid))
                         {
                             perChatMemNum[targetGuid]=1;
                         }
                         else { perChatMemNum.Add(targetGuid, 1); }
                         break;
                     }
                 case "accept":
                     {
                         if (!GuidExists(tgGuid))
                         {
                             users.Add(tgGuid, senderCN); ;
                             pings.Add(tgGuid);   //自动添加至在线成员中
                         }
                         personChat.Add(string.Format(personchatboxfmt, mid,sender, target, 
                                    "server", string.Format(pri_acceptfmt, HtmlText(users[tgGuid].ToString()), datetime), ""));
                         // The acceptor's target is the initiator, so sendid names the initiator's
                         // entry. Example: 7 invites 9 in meeting 3 with set("3","9","7"), which
                         // stores 1 under "3,7,9"; 9 then calls accept("3","7","9"), sendid is
                         // "3,7,9", and the count becomes 2. A missing key converts to 0 and is
                         // stored as 1.
                         if (Convert.ToInt16(perChatMemNum[sendid.ToString()]) == 1)
                         {
                             perChatMemNum.Remove(sendid.ToString());
                             perChatMemNum.Add(sendid.ToString(), 2);
                         }
                         else
                         {
                             perChatMemNum.Remove(sendid.ToString());
                             perChatMemNum.Add(sendid.ToString(), 1);
                         }
                         break;
                     }
             }            
         }
         /// <summary>
         /// refGuid is "mid,target,sender", the entry the target created when it invited this
         /// sender. A count of 0, or a missing key (null converts to 0), clears the pair's history
         /// and the key; any other count posts a refusal notice from the sender.
         /// </summary>
         public void RefuseChatPerson(string mid, string target, string sender, string senderCN)
         {
             StringBuilder bld = new StringBuilder();
             bld.Append(mid);
             bld.Append(",");
             bld.Append(target);
             bld.Append(",");
             bld.Append(sender);
             string refGuid = bld.ToString();
             if (Convert.ToInt16(perChatMemNum[refGuid]) == 0)//不准确，实际只能判断出没有两个人，无法判断对话是否可以
             {                
                 RemovePensonChat(mid, target, sender);
                 perChatMemNum.Remove(refGuid);//服务器上移除聊天记录
             }
             else
             {
                 DateTime dt = DateTime.Now;
                 string datetime = dt.ToString("HH:mm:ss");
                 StringBuilder sbld = new StringBuilder();
                 StringBuilder sbld1 = new StringBuilder();
                 sbld.Append(mid);
                 sbld.Append(",");
                 sbld.Append(target);
                 sbld.Append(",");
                 sbld.Append(target);
                 sbld.Append(",");
                 sbld.Append(sender);
                 sbld1.Append(mid);
                 sbld1.Append(",");
                 sbld1.Append(sender);
                 string tgGuid = sbld1.ToString();
                 if (!GuidExists(tgGuid))
                 {
                     users.Add(tgGuid, senderCN); ;
                     pings.Add(tgGuid);   //自动添加至在线成员中
                 }
                 personChat.Add(string.Format(personchatboxfmt, mid, sender, target,
                           "server", string.Format(pri_chatrefusefmt, HtmlText(users[tgGuid].ToString()), datetime), ""));//邀请拒绝
             }                     
         }
         /// <summary>
         /// Posts an exit notice from the sender, whose "mid,sender" key must be registered, and
         /// then lowers the pair's count so that 2 becomes 1 and anything else becomes 0. When the
         /// count reaches 0, the history is cleared and the key is dropped.
         /// </summary>
         public void ExitChatPerson(string mid, string target, string sender, string type)
         {
             StringBuilder sendid = new StringBuilder();
             StringBuilder recid = new StringBuilder();
             sendid.Append(mid);
             sendid.Append(",");
             sendid.Append(target);
             sendid.Append(",");
             sendid.Append(sender);
             recid.Append(mid);
             recid.Append(",");
             recid.Append(sender);
             recid.Append(",");
             recid.Append(target);
             string reqGuid = sendid.ToString();
             string targetGuid = recid.ToString();
             StringBuilder bld = new StringBuilder();
             bld.Append(mid);
             bld.Append(",");
             bld.Append(sender);
             string tgGuid = bld.ToString();
             DateTime dt = DateTime.Now;
             string datetime = dt.ToString("HH:mm:ss");
             personChat.Add(string.Format(personchatboxfmt, mid, sender, target,
                       "server", string.Format(pri_exitfmt, HtmlText(users[tgGuid].ToString()), datetime), ""));
             // This branch runs when the exiting user started the chat, so its entry is
             // "mid,sender,target".
             if (perChatMemNum.ContainsKey(targetGuid))//队列中依然存在着邀请聊天的人
                                                       //还有已经结束聊天离开的人
             {
                 if (anyone.Contains(sender))
                 {
                     anyone.Remove(sender);
                 }
                 if (Convert.ToInt16(perChatMemNum[targetGuid])==2)
                 {
                     perChatMemNum.Remove(targetGuid);
                     perChatMemNum.Add(targetGuid, 1);
                 }
                 else
                 {
                     perChatMemNum.Remove(targetGuid);
                     perChatMemNum.Add(targetGuid, 0);
                 }
                 // At 0, a pending box entry "mid,target,sender" of this type causes an early
                 // return, which leaves the history and the 0 count in place.
                 if (Convert.ToInt16(perChatMemNum[targetGuid]) == 0)//目标人退出聊天时进行表示更新
                 {
                     switch (type)
                     {
                         case "mireMexOnline": {
                             if (megbox2.Contains(string.Format(megboxfmt, mid, target, sender))) { return; };
                             break;
                         }
                         case "WebService-Xs": {
                             if (megbox3.Contains(string.Format(megboxfmt, mid, target, sender))) { return; };
                             break;
                         }
                         case "WebService-Js": {
                             if (megbox4.Contains(string.Format(megboxfmt, mid, target, sender))) { return; };
                             break;
                         }
                         default: {
                             if (megbox1.Contains(string.Format(megboxfmt, mid, target, sender))) { return; };
                             break;
                         }
                     }
                     RemovePensonChat(mid, target, sender);
                     perChatMemNum.Remove(targetGuid);
                 
                 }
             }
             else//当聊天仅仅是两个人时
             {
                 // Otherwise the exiting user is the acceptor, and the entry is
                 // "mid,target,sender". Example: after 7 invites 9 and 9 accepts,
                 // Exit("3","7","9") lowers "3,7,9" from 2 to 1; when 7 then calls
                 // Exit("3","9","7"), the first branch lowers it to 0 and cleanup follows.
                 if (Convert.ToInt16(perChatMemNum[sendid.ToString()]) == 2)
                 {
                     perChatMemNum.Remove(sendid.ToString());
                     perChatMemNum.Add(sendid.ToString(), 1);
                 }
                 else
                 {
                     perChatMemNum.Remove(sendid.ToString());
                     perChatMemNum.Add(sendid.ToString(), 0);
                 }
                 if (Convert.ToInt16(perChatMemNum[sendid.ToString()]) == 0)//发起者退出聊天时的状态表更新
                 {
                     RemovePensonChat(mid, target, sender);
                     perChatMemNum.Remove(sendid.ToString());
                 }                             
             }
         }
         /// <summary>
         /// 机编和用户之间的交流pc客户端程序设计的地方
         /// </summary>
         /// <param name="mid"></param>
         /// <param name="target"></param>
         /// <param name="sender"></param>
         /// <param name="type"></param>
         public void SetChatMsg(string mid, string target, string sender, string type)
         {
             // Appends "mid,target,sender" to the box picked by type; unknown types use box 1, and
             // duplicates are kept.
             switch (type)
             {
                 case "mireMexOnline": {
                         megbox2.Add(string.Format(megboxfmt, mid, target, sender));
                         break;
                     }
                 case "WebService-Xs": {
                         megbox3.Add(string.Format(megboxfmt, mid, target, sender));
                         break;

                     }
                 case "WebService-Js": {
                         megbox4.Add(string.Format(megboxfmt, mid, target, sender));
                         break;

                     }
                 default:{
                 megbox1.Add(string.Format(megboxfmt, mid, target, sender));
                 break;
                 }
             }
         }
         /// <summary>
         /// Removes the entry with sender and target swapped, so RemoveChatMsg("3","7","9",t)
         /// removes what SetChatMsg("3","9","7",t) added; only the first match is removed.
         /// </summary>
         public void RemoveChatMsg(string mid, string target, string sender, string type)
         {
             switch (type)
             {
                 case "mireMexOnline":
                     megbox2.Remove(string.Format(megboxfmt, mid, sender, target));
                     break;
                 case "WebService-Xs":
                     megbox3.Remove(string.Format(megboxfmt, mid, sender, target));
                     break;
                 case "WebService-Js":
                     megbox4.Remove(string.Format(megboxfmt, mid, sender, target));
                     break;
                 default:
                     megbox1.Remove(string.Format(megboxfmt, mid, sender, target));
                     break;
             }
         }
         /// <summary>
         /// Looks for "mid,target,sender" in the box picked by type, in the same order SetChatMsg
         /// writes it, and returns false otherwise.
         /// </summary>
         public bool ChatPersonExists(string mid, string target, string sender,string type)
         {
             StringBuilder senid = new StringBuilder();
             StringBuilder recid = new StringBuilder();
             senid.Append(mid);
             senid.Append(",");
             senid.Append(target);
             senid.Append(",");
             senid.Append(sender);
             recid.Append(mid);
             recid.Append(",");
             recid.Append(sender);
             recid.Append(",");
             recid.Append(target);
             string rec = senid.ToString();
             string send = recid.ToString();
             bool isExist = false;
             switch (type)
             {
                 case "mireMexOnline":
                     {
                         if (megbox2.Contains(string.Format(megboxfmt, mid, target, sender))) { return true; };
                         break;

                     }
                 case "WebService-Xs":
                     {
                         if (megbox3.Contains(string.Format(megboxfmt, mid, target, sender))) { return true; };
                         break;

                     }
                 case "WebService-Js":
                     {
                         if (megbox4.Contains(string.Format(megboxfmt, mid, target, sender))) { return true;  }
                         break;

                     }
                 default:
                     {
                         if (megbox1.Contains(string.Format(megboxfmt, mid, target, sender))) { return true; };
                         break;
                     }
             }
             return isExist;
         }
        #endregion
    }
}
