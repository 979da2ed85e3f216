/*
 * Sends an SMS for one request: it reads the recipient numbers and message text from the request,
 * loads them with a connection and credentials into the shared SMS instance under a lock, starts
 * an instant send, and then writes a status string back as the response.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class SMS_doSend : System.Web.UI.Page
{
    private void Page_Load(object sender, EventArgs e)
    {
        string sCellNumbers = Request["RecvMpNum"].ToString();
        string sContent = Request["Message"].ToString();
        ClsPub clsPub = new ClsPub();
        _mireMexSMS.SMSInfo smsInfo = new _mireMexSMS.SMSInfo();
        _mireMexSMS.SMS sms = _mireMexSMS.SMS.Instance;
        smsInfo.CellNumber = sCellNumbers;
        smsInfo.SmsContent = sContent;
        // The instance is shared across requests, so filling its fields and starting the send
        // happen under one lock, keeping concurrent requests from mixing each other's message or
        // credentials.
        lock (sms)
        {
            sms.SmsInfo = smsInfo;
            sms.Dbcon = clsPub.cnQuatatix;// 从已新建的数据库链接中获取con
            sms.UID=ClsPub.OperationUid;
            sms.PSW=ClsPub.Password;
            sms.startInstantSend();// 开始发送短信
        }
        string strReturn;
        // Falls back to the fixed completion text when nothing stored a status in the session.
        if (Session["SmsStatus"] != null)
        {
            strReturn = (string)Session["SmsStatus"];
        }
        else
        {
            strReturn = "发送完毕!";
        }
        Response.Write(strReturn);

    }
    #region Web 窗体设计器生成的代码
    override protected void OnInit(EventArgs e)
    {
        //
        // CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        //
        InitializeComponent();
        base.OnInit(e);
    }

    /// <summary>
    /// Page_Load runs only because this wiring attaches it to the Load event during OnInit.
    /// </summary>
    private void InitializeComponent()
    {
        this.Load += new System.EventHandler(this.Page_Load);
    }
    #endregion
}
