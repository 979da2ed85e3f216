using System;
using System.Linq;
using System.Web;
using System.Data;
using Chat.ChatCls;
using ZaltaTro;
using static ZaltaTro.ClTo_G;

namespace Chat.ChatCls
{
    /// <summary>
    /// 聊天会员
    /// </summary>
    public class ChatUser
    {
        /// <summary>
        /// 聊天日志编号 主键/自增列
        /// </summary>
        public const string Column_RId = "Rid";
        /// <summary>
        /// 用户UID
        /// </summary>
        public const string Column_UID = "Uid";
        /// <summary>
        /// 用户昵称，只能用数字和字速(非中文)
        /// </summary>
        public const string Column_NickName = "NickName";
        /// <summary>
        /// 登录时间
        /// </summary>
        public const string Column_StartTime = "StartTime";
        /// <summary>
        /// 退出时间
        /// </summary>
        public const string Column_EndTime = "EndTime";
        /// <summary>
        /// 活动时间
        /// </summary>
        public const string Column_ActiveTime = "ActiveTime";
        /// <summary>
        /// 登录IP
        /// </summary>
        public const string Column_LoginIP = "LoginIP";
        /// <summary>
        /// 浏览器信息
        /// </summary>
        public const string Column_LoginBrowser = "CBrowser";
        /// <summary>
        /// 对话状态，整数
        /// </summary>
        public const string Column_OnlineStatus = "OnlineStatus";
        /// <summary>
        /// 描述
        /// </summary>
        public const string Column_Description = "Discription";

        private DataTable LogUsrDt;
        private DataRow[] LogUsrDrs;
        private DataRow LogUsrDr;

        private int _id;
        private string _username;
        private int _useruid;
        private int _tochateruid;
        private int _roomid;
        private string _uguid;
        private string _sessionid;
        private DateTime _StartTime;
        private DateTime _EndTime;
        private DateTime _ActiveTime;
        /// <summary>
        /// These two are DateTime even though the columns they name hold IP and browser text.
        /// </summary>
        private DateTime _LoginIP;
        private DateTime _CBrowser;
        private short _OnlineStatus;
        private string _Description;
        private bool _isexists;
        private int _logintime;

        /// <summary>
        /// 聊天日志编号 主键/自增列
        /// </summary>
        public int ID
        {
            set { _id = value; }
            get { return _id; }
        }
        /// <summary>
        /// 用户昵称，只能用数字和字速(非中文)
        /// </summary>
        public string UserName
        {
            set { _username = value; }
            get { return _username; }
        }
        /// <summary>
        /// 用户UID
        /// </summary>
        public int UserUID
        {
            set { _useruid = value; if (LogUsrDt != null) aChatUser(); }
            get { return _useruid; }
        }
        /// <summary>
        /// 对话双方UID
        /// </summary>
        public int ToChaterUID
        {
            set { _tochateruid = value; }
            get { return _tochateruid; }
        }
        public int RoomID
        {
            set { _roomid = value; }
            get { return _roomid; }
        }
        public string uGuid
        {
            set { _uguid = value; }
            get { return _uguid; }
        }
        public string SessionID
        {
            set { _sessionid = value; }
            get { return _sessionid; }
        }
        /// <summary>
        /// 登录时间
        /// </summary>
        public DateTime StartTime
        {
            set { _StartTime = value; }
            get { return _StartTime; }
        }
        /// <summary>
        /// 退出时间
        /// </summary>
        public DateTime EndTime
        {
            set { _EndTime = value; }
            get { return _EndTime; }
        }
        /// <summary>
        /// 活动时间
        /// </summary>
        public DateTime ActiveTime
        {
            set { _ActiveTime = value; }
            get { return _ActiveTime; }
        }
        /// <summary>
        /// 登录IP
        /// </summary>
        public DateTime LoginIP
        {
            set { _LoginIP = value; }
            get { return _LoginIP; }
        }
        /// <summary>
        /// 浏览器信息
        /// </summary>
        public DateTime CBrowser
        {
            set { _CBrowser = value; }
            get { return _CBrowser; }
        }
        /// <summary>
        /// 对话状态，整数
        /// </summary>
        public Int16 OnlineStatus
        {
            set { _OnlineStatus = value; }
            get { return _OnlineStatus; }
        }
        /// <summary>
        /// 描述
        /// </summary>
        public string Description
        {
            set { _Description = value; }
            get { return _Description; }
        }

        /// <summary>
        /// 是否存在
        /// </summary>
        public bool IsExists
        {
            set { _isexists = value; }
            get { return _isexists; }
        }

        /// <summary>
        /// 上次登录时间
        /// </summary>
        public int LoginTime
        {
            set { _logintime = value; }
            get { return _logintime; }
        }
        /// <summary>
        /// This constructor sets only the UID. No row is looked up, so the indexer is not usable.
        /// </summary>
        public ChatUser(int uid)
        {
            this.UserUID = uid;
        }
        /// <summary>
        /// The table is kept by reference, so changes made through the indexer go into the caller's
        /// DataTable. The user's row is looked up when UserUID is set.
        /// </summary>
        public ChatUser(DataTable dt)
        {
            LogUsrDt = dt;
            aChatUser();
        }
        public ChatUser()
        {
        }

        /// <summary>
        /// 获取当前在线会员
        /// </summary>
        /// <returns></returns>
        public DataRowCollection ToRows()
        {
            DataRowCollection drwRows = null;
            // The method returns null, not an empty collection, when there is no table or the
            // table has no rows.
            if (LogUsrDt != null && LogUsrDt.Rows.Count > 0)
            {
                drwRows = LogUsrDt.Rows;
            }
            return drwRows;
        }
        /// <summary>
        /// 指定会员UID信息
        /// </summary>
        /// <returns></returns>
        private bool aChatUser()
        {
            bool bl = false;
            // Called from the DataTable constructor, UserUID is not set yet and the filter is
            // "UID=0"; setting UserUID looks the row up again.
            LogUsrDrs = LogUsrDt.Select("UID=" + UserUID);
            if (LogUsrDrs.Length > 0)
            {
                // Only the first matching row is kept. Later duplicates of the same UID are
                // ignored.
                LogUsrDr = LogUsrDrs[0];
                bl = true;
            }
            return bl;
        }

        public object this[string columname]
        {
            get
            {
                // If aChatUser found no row, LogUsrDr is null and both get and set throw
                // NullReferenceException.
                return LogUsrDr[columname];
            }
            set
            {
                LogUsrDr[columname] = value;
            }
        }
        /// <summary>
        /// 在线聊天会员是否存在于CHAT02中
        /// </summary>
        /// <param name="username"></param>
        /// <returns></returns>
        public bool MemberExists(string username)
        {
            // This method always returns false and does not look at username.
            return false;
        }
    }
}
