/*
 * Plain data holder for one member entry: ID, MID, Sequence, MUID, Description and IsOnline. Each
 * is a property over a private field with no checks or defaults beyond the type's zero or null.
 */
namespace Chat.ChatNew
{
    /// <summary>
    /// MMembersInfo 的摘要说明
    /// </summary>
    public class MMembersInfo
    {
        private int _id;
        private int _mid;
        /// <summary>
        /// A short, so values above 32767 don't fit.
        /// </summary>
        private short _sequence;
        private int _muid;
        private string _description;
        /// <summary>
        /// An int, not a bool, so any number can be stored.
        /// </summary>
        private int _isonline;

        public int ID
        {
            get { return _id; }
            set { _id = value; }
        }
        public int MID
        {
            get { return _mid; }
            set { _mid = value; }
        }
        public short Sequence
        {
            get { return _sequence; }
            set { _sequence = value; }
        }
        public int MUID
        {
            get { return _muid; }
            set { _muid = value; }
        }
        public string Description
        {
            get { return _description; }
            set { _description = value; }
        }
        public int IsOnline
        {
            get { return _isonline; }
            set { _isonline = value; }
        }
	public MMembersInfo()
	{
        }
    }
}
