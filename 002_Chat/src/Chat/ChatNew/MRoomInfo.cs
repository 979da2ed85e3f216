/*
 * Data holder for one room: identifiers, name, dates, flags, news, owner fields, online count and
 * description. Each is a property over a private field with no validation, so whatever the loading
 * code assigns is kept as is.
 */
namespace Chat.ChatNew
{
    /// <summary>
    /// MRoomInfo 的摘要说明
    /// </summary>
    public class MRoomInfo
    {
        private int _mid;
        private string _mname;
        /// <summary>
        /// StartDate and EndDate are kept as strings, so no date parsing or range check happens
        /// here.
        /// </summary>
        private string _startdate;
        private string _enddate;
        /// <summary>
        /// AllowAnyOne, IsEnable and IsSecrets are shorts, so any short value can be stored, not
        /// just 0 or 1.
        /// </summary>
        private short _allowanyone;
        private short _isenable;
        /// <summary>
        /// Typed as object and stored unconverted; if it holds bytes, reading it as text needs a
        /// conversion such as ChatUtility.GetContent.
        /// </summary>
        private object _mnews;
        private int _cid;
        private int _muid;
        private string _mcname;
        private short _issecrets;
        /// <summary>
        /// A stored number, not computed from member rows in this class.
        /// </summary>
        private int _onlineusercount;
        private string _description;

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
        public string StartDate
        {
            get { return _startdate; }
            set { _startdate = value; }
        }
        public string EndDate
        {
            get { return _enddate; }
            set { _enddate = value; }
        }
        public short AllowAnyOne
        {
            get { return _allowanyone; }
            set { _allowanyone = value; }
        }
        public short IsEnable
        {
            get { return _isenable; }
            set { _isenable = value; }
        }
        public object MNews
        {
            get { return _mnews; }
            set { _mnews = value; }
        }
        public int CID
        {
            get { return _cid; }
            set { _cid = value; }
        }
        public int MUID
        {
            get { return _muid; }
            set { _muid = value; }
        }
        public string MCName
        {
            get { return _mcname; }
            set { _mcname = value; }
        }
        public short IsSecrets
        {
            get { return _issecrets; }
            set { _issecrets = value; }
        }
        public int OnlineUserCount
        {
            get { return _onlineusercount; }
            set { _onlineusercount = value; }
        }
        public string Description
        {
            get { return _description; }
            set { _description = value; }
        }
	public MRoomInfo()
	{
        }
    }
}
