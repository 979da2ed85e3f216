/*
 * Caches the processing details of one mail in the ASP.NET session under keys beginning with
 * PMail_. Each Get method returns the cached value when the stored mail ID is non-zero and equals
 * the one asked for. Otherwise SetSession reloads every field from the first row of GetMailTo, and
 * the method then returns the value. Only one mail is held per session, so asking about a
 * different mail replaces all seven cached fields.
 */
using GARRAVEX.Html;
using System;
using System.Web;

namespace GARRAVEX.ProcessMail
{
    /// <summary>
    /// 所处理的邮件session存储
    /// </summary>
    public class MailSession : MailBase
    {
        /// <summary>
        /// A missing key reads as 0, which the Get methods treat as nothing cached; a request for
        /// mail 0 therefore always reloads.
        /// </summary>
        private long MailId
        {
            get
            {
                // Every property reads HttpContext.Current.Session directly, so these calls need a
                // request with session state enabled.
                if (HttpContext.Current.Session["PMail_MailId"] != null)
                {
                    return Convert.ToInt64(HttpContext.Current.Session["PMail_MailId"]);
                }
                return 0;
            }
            set { HttpContext.Current.Session["PMail_MailId"] = value; }
        }
        //邮件办理过程
        private string Process
        {
            get
            {
                if (HttpContext.Current.Session["PMail_Process"] != null)
                {
                    return Convert.ToString(HttpContext.Current.Session["PMail_Process"]);
                }
                return "";
            }
            set { HttpContext.Current.Session["PMail_Process"] = value; }
        }
        //邮件办理意见
        private string Taken
        {
            get
            {
                if (HttpContext.Current.Session["PMail_Taken"] != null)
                {
                    return Convert.ToString(HttpContext.Current.Session["PMail_Taken"]);
                }
                return "";
            }
            set { HttpContext.Current.Session["PMail_Taken"] = value; }
        }
        //终办办理顺序
        private int Sequence
        {
            get
            {
                if (HttpContext.Current.Session["PMail_Sequence"] != null)
                {
                    return Convert.ToInt32(HttpContext.Current.Session["PMail_Sequence"]);
                }
                return 0;
            }
            set { HttpContext.Current.Session["PMail_Sequence"] = value; }
        }
        //收件人处理状态0:待收;1:在办;2:办毕 -1:撤销
        private int ProcessState
        {
            // An absent key reads as 0, the same value as the waiting state in the code list
            // above.
            get
            {
                if (HttpContext.Current.Session["PMail_ProcessState"] != null)
                {
                    return Convert.ToInt32(HttpContext.Current.Session["PMail_ProcessState"]);
                }
                return 0;
            }
            set { HttpContext.Current.Session["PMail_ProcessState"] = value; }
        }
        //办理人电话
        private string Tel
        {
            get
            {
                if (HttpContext.Current.Session["PMail_Tel"] != null)
                {
                    return Convert.ToString(HttpContext.Current.Session["PMail_Tel"]);
                }
                return "";
            }
            set { HttpContext.Current.Session["PMail_Tel"] = value; }
        }
        //收件人
        private string Receiver
        {
            get
            {
                if (HttpContext.Current.Session["PMail_Receiver"] != null)
                {
                    return Convert.ToString(HttpContext.Current.Session["PMail_Receiver"]);
                }
                return "";
            }
            set { HttpContext.Current.Session["PMail_Receiver"] = value; }
        }
        //情况说明
        private string ProcessDesc
        {
            get
            {
                if (HttpContext.Current.Session["PMail_ProcessDesc"] != null)
                {
                    return Convert.ToString(HttpContext.Current.Session["PMail_ProcessDesc"]);
                }
                return "";
            }
            set { HttpContext.Current.Session["PMail_ProcessDesc"] = value; }
        }
        /// <summary>
        /// 获取邮件办理过程
        /// </summary>
        /// <param name="MailId">邮件ID</param>
        /// <returns></returns>
        public string GetProcess(long MailId)
        {
            // A cache hit needs a non-zero stored ID equal to MailId; otherwise GetMailTo is
            // called again, once for each change of mail.
            if (this.MailId != 0 && this.MailId == MailId)
            {
                return Process;
            }
            else
            {
                SetSession(MailId);
                return Process;
            }
        }
        /// <summary>
        /// 获取邮件办理意见
        /// </summary>
        /// <param name="MailId">邮件ID</param>
        /// <returns></returns>
        public string GetTaken(long MailId)
        {
            if (this.MailId != 0 && this.MailId == MailId)
            {
                return Taken;
            }
            else
            {
                SetSession(MailId);
                return Taken;
            }
        }
        /// <summary>
        /// 获取邮件办理人电话
        /// </summary>
        /// <param name="MailId">邮件ID</param>
        /// <returns></returns>
        public string GetTel(long MailId)
        {
            if (this.MailId != 0 && this.MailId == MailId)
            {
                return Tel;
            }
            else
            {
                SetSession(MailId);
                return Tel;
            }
        }
        /// <summary>
        /// 获取邮件收件人
        /// </summary>
        /// <param name="MailId">邮件ID</param>
        /// <returns></returns>
        public string GetReceiver(long MailId)
        {
            if (this.MailId != 0 && this.MailId == MailId)
            {
                return Receiver;
            }
            else
            {
                SetSession(MailId);
                return Receiver;
            }
        }
        /// <summary>
        /// 获取邮件处理情况
        /// </summary>
        /// <param name="MailId">邮件ID</param>
        /// <returns></returns>
        public string GetProcessDesc(long MailId)
        {
            if (this.MailId != 0 && this.MailId == MailId)
            {
                return ProcessDesc;
            }
            else
            {
                SetSession(MailId);
                return ProcessDesc;
            }
        }
        /// <summary>
        /// 获取邮件终办办理顺序
        /// </summary>
        /// <param name="MailId">邮件ID</param>
        /// <returns></returns>
        public int GetSequence(long MailId)
        {
            // Sequence and ProcessState use the same check but return integers, 0 when the value
            // was never stored.
            if (this.MailId != 0 && this.MailId == MailId)
            {
                return Sequence;
            }
            else
            {
                SetSession(MailId);
                return Sequence;
            }
        }
        /// <summary>
        /// 获取邮件收件人处理状态
        /// </summary>
        /// <param name="MailId">邮件ID</param>
        /// <returns></returns>
        public int GetProcessState(long MailId)
        {
            if (this.MailId != 0 && this.MailId == MailId)
            {
                return ProcessState;
            }
            else
            {
                SetSession(MailId);
                return ProcessState;
            }
        }
        /// <summary>
        /// 设置session
        /// </summary>
        /// <param name="MailId">邮件ID</param>
        public void SetSession(long MailId)
        {
            // The method expects at least one row. An empty table throws at Rows[0], and in that
            // case nothing is cached.
            System.Data.DataTable Dt = GetMailTo(MailId);
            // MailId is cleared before the fields and stored after them, so a failure part way
            // through leaves nothing cached.
            this.MailId = 0;
            // Only the first row is used, and any further rows returned by GetMailTo are ignored;
            // Convert.ToString turns a DBNull column into an empty string.
            Process = Convert.ToString(Dt.Rows[0]["Process"]);
            Taken = Convert.ToString(Dt.Rows[0]["Taken"]);
            // Convert.ToInt32 throws InvalidCastException on DBNull, so a null Sequence or
            // ProcessState ends the load at this point.
            Sequence = Convert.ToInt32(Dt.Rows[0]["Sequence"]);
            ProcessState = Convert.ToInt32(Dt.Rows[0]["ProcessState"]);
            Tel = Convert.ToString(Dt.Rows[0]["Tel"]);
            Receiver = Convert.ToString(Dt.Rows[0]["Receiver"]);
            ProcessDesc = Convert.ToString(Dt.Rows[0]["ProcessDesc"]);
            // Because this is set last, a later Get with the same ID is served from the session
            // without calling GetMailTo.
            this.MailId = MailId;
        }
    }

}
