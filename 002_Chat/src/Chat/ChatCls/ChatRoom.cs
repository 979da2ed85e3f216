/*
 * Holds the settings and live state of one chat room as a plain data object. Each property reads
 * and writes its own private field with no checks, so any value is accepted, including null
 * strings or a null News array. The two constructors differ only in that one presets ID.
 */
using System.Collections;

namespace Chat.ChatCls
{
    /// <summary>
    /// 聊天室类
    /// </summary>
    public class ChatRoom
    {
        private int _cid;
        private int _id;
        private string _name;
        private string _desc;
        /// <summary>
        /// Start and end times are kept as strings, so nothing here parses, validates or orders
        /// them.
        /// </summary>
        private string _starttime;
        private string _endtime;
        private bool _IsLimitUsrs;
        private bool _isenable;
        private bool _issecret;
        private byte[] _news;
        private int _uid;
        private int _onlineusercount;
        private bool _isexists;
        private long _maxmsgid;

        /// <summary>
        /// This is a public field rather than a property, and neither constructor creates the list,
        /// so it stays null until a caller assigns one.
        /// </summary>
        public ArrayList UserList;

        public ChatRoom()
        {
        }

        /// <summary>
        /// Presets ID from roomid; every other field keeps its default of 0, false or null.
        /// </summary>
        public ChatRoom(int roomid)
        {
            ID = roomid;
        }

        public int CID
        {
            set { this._cid = value; }
            get { return this._cid; }
        }

        /// <summary>
        /// 房间ID
        /// </summary>
        public int ID
        {
            set { this._id = value; }
            get { return this._id; }
        }

        public string Name
        {
            set { this._name = value; }
            get { return this._name; }
        }

        public string Desc
        {
            set { this._desc = value; }
            get { return this._desc; }
        }

        public string StartTime
        {
            set { this._starttime = value; }
            get { return this._starttime; }
        }

        public string EndTime
        {
            set { this._endtime = value; }
            get { return this._endtime; }
        }

        public bool IsLimitUsrs
        {
            set { this._IsLimitUsrs = value; }
            get { return this._IsLimitUsrs; }
        }

        public bool IsEnable
        {
            set { this._isenable = value; }
            get { return this._isenable; }
        }

        public bool IsSecret
        {
            set { this._issecret = value; }
            get { return this._issecret; }
        }

        /// <summary>
        /// The array reference itself is stored and returned, so a change to its bytes by one
        /// holder is seen by every other holder.
        /// </summary>
        public byte[] News
        {
            set { this._news = value; }
            get { return this._news; }
        }

        public int UID
        {
            set { this._uid = value; }
            get { return this._uid; }
        }

        /// <summary>
        /// 在线人数
        /// </summary>
        public int OnLineUserCount
        {
            set { this._onlineusercount = value; }
            get { return this._onlineusercount; }
        }

        public bool IsExists
        {
            set { this._isexists = value; }
            get { return this._isexists; }
        }

        public long MaxMsgId
        {
            set { this._maxmsgid = value; }
            get { return this._maxmsgid; }
        }
    }
}
