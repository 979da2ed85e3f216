/*
 * Holds one chat room's style settings as plain settable fields: template option, meeting number,
 * font, colours and upload suffix. There is no validation, and no defaults beyond the language's
 * zero and null values.
 */
namespace Chat.ChatNew
{
    public class MRoomStyleInfo
    {
        #region Model
        /// <summary>
        /// Each property below reads and writes only its own backing field. Nothing ties these
        /// values together, so keeping MID and UIStyleID consistent with each other is left to the
        /// code that fills the object.
        /// </summary>
        private int _uistyleid;
        private string _uistylename;
        private long _mid;
        private string _fontname;
        private short _fontsize;
        /// <summary>
        /// Italic and underline are stored as short rather than bool, so any number is accepted.
        /// This class gives no meaning to a value beyond what callers assign.
        /// </summary>
        private short _italic;
        private short _uderline;
        /// <summary>
        /// Font name, colours and suffix are raw strings with no format check; an unset one stays
        /// null.
        /// </summary>
        private string _fontcolor;
        private string _suffix;
        private string _backgroundcolor;
        /// <summary>
        /// 聊天室模板选项编号
        /// </summary>
        public int UIStyleID
        {
            set { _uistyleid = value; }
            get { return _uistyleid; }
        }
        /// <summary>
        /// 聊天室模板选项名称
        /// </summary>
        public string UIStyleName
        {
            set { _uistylename = value; }
            get { return _uistylename; }
        }
        /// <summary>
        /// 会议编号
        /// </summary>
        public long MID
        {
            set { _mid = value; }
            get { return _mid; }
        }
        /// <summary>
        /// 聊天室字体
        /// </summary>
        public string FontName
        {
            set { _fontname = value; }
            get { return _fontname; }
        }
        /// <summary>
        /// 聊天室字号
        /// </summary>
        public short FontSize
        {
            set { _fontsize = value; }
            get { return _fontsize; }
        }
        /// <summary>
        /// 聊天室是否倾斜
        /// </summary>
        public short Italic
        {
            set { _italic = value; }
            get { return _italic; }
        }
        /// <summary>
        /// 聊天室是否下划线
        /// </summary>
        public short UderLine
        {
            set { _uderline = value; }
            get { return _uderline; }
        }
        /// <summary>
        /// 聊天室字体颜色
        /// </summary>
        public string FontColor
        {
            set { _fontcolor = value; }
            get { return _fontcolor; }
        }
        /// <summary>
        /// 聊天室上传文件后缀
        /// </summary>
        public string Suffix
        {
            set { _suffix = value; }
            get { return _suffix; }
        }
        /// <summary>
        /// 聊天室背景颜色
        /// </summary>
        public string BackGroundColor
        {
            set { _backgroundcolor = value; }
            get { return _backgroundcolor; }
        }
        #endregion Model
    }
}
