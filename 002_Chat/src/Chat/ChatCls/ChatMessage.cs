/*
 * Holds one chat message: its sender and target with their names and other details, the MID and
 * MName pair, a data row, a whisper flag and any attached images, and turns its type into display
 * text on demand. Nearly every member is a plain get/set wrapper over a private field. The only
 * logic is the Content getter, which builds its text from MessageType, the sender and target
 * fields and MName at the moment it is read. Callers therefore set those fields before reading
 * Content, because the getter uses whatever they hold at that time.
 */
using System;
using System.Timers;
namespace Chat.ChatCls
{
    public class ChatMessage
    {
        /// <summary>
        /// One image file attached to a message. Imgfiles is a public array field of these, so it
        /// stays null until a caller assigns an array.
        /// </summary>
        public struct Imgfile
        {
            public long DayBookId;
            public int BatchId;
            public string Suffix;
            public string FileName;
            public string Identity;
            public int FileIndex;  
        }
        #region 成员变量
        private long _id;
        private string _createdate;

        private int _mid;
        private string _mname;

        private int _senderuid;
        private string _sendercname;
        private string _senderszbm;
        private string _senderdrzw;

        private int _targetuid;
        private string _targetcname;
        private string _targetszbm;
        private string _targetdrzw;

        private string _content;
        private string _messagetype;

        private System.Data.DataRow _messagedr;
        private bool _iswhisper;

        public Imgfile[] Imgfiles;
        #endregion
        #region 属性
        public long ID
        {
            get { return _id; }
            set { _id = value; }
        }
        public string CreateDate
        {
            get { return _createdate; }
            set { _createdate = value; }
        }

        public int MID
        {
            get { return _mid; }
            set { _mid = value; }
        }
        public string MName
        {
            get { return _mname; }
            set { _mname = value; }
        }

        public int SenderUID
        {
            get { return _senderuid; }
            set { _senderuid = value; }
        }
        public string SenderCName
        {
            get { return _sendercname; }
            set { _sendercname = value; }
        }
        public string SenderSzbm
        {
            get { return _senderszbm; }
            set { _senderszbm = value; }
        }
        public string SenderDrzw
        {
            get { return _senderdrzw; }
            set { _senderdrzw = value; }
        }

        public int TargetUID
        {
            get { return _targetuid; }
            set { _targetuid = value; }
        }
        public string TargetCName
        {
            get { return _targetcname; }
            set { _targetcname = value; }
        }
        public string TargetSzbm
        {
            get { return _targetszbm; }
            set { _targetszbm = value; }
        }
        public string TargetDrzw
        {
            get { return _targetdrzw; }
            set { _targetdrzw = value; }
        }

        /// <summary>
        /// Reading and writing are not symmetric. The setter stores raw text in _content, but the
        /// getter returns it only when MessageType is "Custom". For "Login", "Logout" and "Timeout"
        /// the getter formats a template stamped with the current time (yyyy-MM-dd HH:mm:ss), so
        /// two reads can differ. Any other type, including null, yields an empty string. The
        /// Timeout template is inline HTML rather than a ConstConfig string: placeholder 0 is the
        /// style class, 1 the sender name, 2 the time and 3 the UID, with sid fixed at -2.
        /// </summary>
        public string Content
        {
            get 
            {
                string mes = string.Empty;
                // A login where SenderUID equals TargetUID uses the self template with
                // serverstyle, MName, time and SenderUID. Any other login, and every logout, also
                // passes SenderCName as argument 1, which shifts the later arguments by one, so
                // each template's placeholder numbers must match its own argument list.
                if(MessageType == "Login")
                {
                    if (SenderUID == TargetUID)
                    {
                        mes = string.Format(ConstConfig.self_loginmsg
                            ,ConstConfig.serverstyle
                            , MName
                            , System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                            , SenderUID);
                    }
                    else
                    {
                        mes = string.Format(ConstConfig.other_loginmsg
                        ,ConstConfig.serverstyle
                        ,SenderCName
                        , MName
                        , System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                        , SenderUID);
                    }
                    
                }
                else if (MessageType == "Logout")
                    mes = string.Format(ConstConfig.other_logoutmsg
                        ,ConstConfig.serverstyle
                        ,SenderCName
                        , MName
                        , System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                        , SenderUID);
                else if (MessageType == "Timeout")
                    mes = string.Format("<li class=\"{0}\" uid=\"{3}\" sid=\"-2\"><img src=\"images/chater.gif\"><font color=\"#cc3333\">{1}</font>超时退出。</li>&nbsp;&nbsp;<I>{2}</I>"
                        ,ConstConfig.serverstyle
                        , SenderCName
                        , System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                        , SenderUID);
                else if (MessageType == "Custom")
                    mes = _content;

                return mes;
            }
            set { _content = value; }
        }

        public string MessageType
        {
            get { return _messagetype; }
            set { _messagetype = value; }
        }

        public System.Data.DataRow MessageDr
        {
            get { return _messagedr; }
            set { _messagedr = value; }
        }

        public bool IsWhisper
        {
            get { return _iswhisper; }
            set { _iswhisper = value; }
        }
        #endregion
    }
}
