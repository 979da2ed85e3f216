/*
 * Carries one SMS record as a data object: sequence number, phone number, text, recipient name,
 * status, send type, index and handling time. The constructor sets the string fields to empty
 * strings instead of null. HandleTime stays DateTime.MinValue until it is set.
 */
using System;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.SqlClient;
using System.Web.Mail;
using ZaltaTro;
using Chat.ChatCls;

namespace _mireMexSMS
{
    public class SMSInfo
    {
        private int _smsNo;
        private string _cellNumber;
        private string _smsContent;
        private DateTime _handleTime;
        private Int16 _status;
        private string _toName;
        private Byte _sendType;
        private Int16 _smsIndex;

        public SMSInfo()
        {
            // SendType, SmsIndex and HandleTime are not set here and keep their default values.
            SmsNo = 0;
            CellNumber = "";
            SmsContent = "";
            Status = 0;
            ToName = "";
        }

        /// <summary>
        /// 短信流水号
        /// </summary>
        public int SmsNo
        {
            set { this._smsNo = value; }
            get { return this._smsNo; }
        }
        /// <summary>
        /// 手机号码
        /// </summary>
        public string CellNumber
        {
            set { this._cellNumber = value; }
            get { return this._cellNumber; }
        }

        /// <summary>
        /// 短信内容
        /// </summary>
        public string SmsContent
        {
            set { this._smsContent = value; }
            get { return this._smsContent; }
        }

        /// <summary>
        /// 短信状态：0，未发送；1，已发送；2，已接收
        /// </summary>
        public Int16 Status
        {
            // Nothing here checks that the value is one of the documented states.
            set { this._status = value; }
            get { return this._status; }
        }
        /// <summary>
        /// 接收短信的人的姓名
        /// </summary>
        public string ToName
        {
            set { this._toName = value; }
            get { return this._toName; }
        }
        /// <summary>
        /// 发送方式（0代表自动，1代表手工，2代表回复）
        /// </summary>
        public Byte SendType
        {
            // Setting SendType to 0 (automatic) also resets SmsNo to 0, so when both are assigned,
            // set SendType first. For example, SmsNo = 15 followed by SendType = 0 leaves SmsNo at
            // 0.
            set { _sendType = value; if (value == 0) { SmsNo = 0; } }
            get { return _sendType; }
        }
        public Int16 SmsIndex
        {
            set { this._smsIndex = value; }
            get { return this._smsIndex; }
        }
        /// <summary>
        /// 处理时间
        /// </summary>
        public DateTime HandleTime
        {
            set { this._handleTime = value; }
            get { return this._handleTime; }
        }
    }
}
