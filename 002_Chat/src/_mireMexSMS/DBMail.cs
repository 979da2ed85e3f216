/*
 * Files an internal mail record and routes it to a list of recipients through database helpers,
 * then logs the step. M_NewMail drives the flow: starting from the writer's username, it creates
 * the mail body record and stores the subject as an encoded file. It then adds the writer's own
 * entry, updates its process state and appends attachments. Next it adds one entry for each
 * recipient and finally writes a day-book entry through M_NewDayBook. Every database call goes
 * through tempconn, so TempConn must be set first, and looked-up user data is kept in fields
 * shared between calls.
 */
using System;
using System.Data;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.SqlClient;
using System.Net.Mail;
using System.Web.Mail;
using ZaltaTro;
using System.Text;
namespace _mireMexSMS
{
    public partial class DBMail
    {
        /// <summary>
        /// u_id, u_cnname and u_mphone are read right after each P_CTo_U call and act as state
        /// shared between that call and M_NewMail.
        /// </summary>
        int uid;
        int u_id;
        string u_mphone;
        string u_cnname;
        string u_name;
        string psw;
        System.Data.SqlClient.SqlConnection tempconn;
        public DBMail()
        {

        }
        public System.Data.SqlClient.SqlConnection TempConn
        {
            set { tempconn = value; }
            get { return tempconn; }
        }
        /// <summary>
        /// 用户UID
        /// </summary>
        public int UID
        {
            set { uid = value; }
            get { return uid; }
        }
        /// <summary>
        /// 用户密码
        /// </summary>
        public string PSW
        {
            set { psw = value; }
            get { return psw; }
        }
        #region 内部E-mail系统使用(第一阶段开始)
        /// <summary>
        /// /*内部邮件提交流程(内部邮件系统使用)
        ///（-uid-M_drawerUID,-psw-M_drawerPSW,-uid-M_uname,
        ///-u_cnname-M_cname,-day1-M_Threeday,-day2-M_Sevenday--b1-out-b2-inn-fid-M_fid-b）
        /// </summary>
        /// <param name="ss">uname-psw--表头--提交人(单个)-型号-xx-单位xx-(型号-单位)n号</param>
        public bool M_NewMail(string[] ss)
        {
            if (ss.Length > 1)
            {
                try
                {
                    string TargetUname = ss[0];
                    // The plain password in ss[1] is replaced by the MD5 hash that
                    // FormsAuthentication produces, and only that hash is passed on.
                    string TargetPsw = FormsAuthentication.HashPasswordForStoringInConfigFile(ss[1], "MD5");

                    int WriterUID = 0;
                    int CID = 0;
                    string WriterUName = "";
                    string Subject = ss[2];
                    P_CTo_U(TargetUname);
                    WriterUName = u_cnname;
                    // A u_id of 0 after the writer lookup aborts the method before anything is
                    // written.
                    if (u_id == 0)
                    {
                        return false;
                    }
                    WriterUID = u_id;
                    int BodyFilesCID = AddMailFile(WriterUName, u_id, TargetPsw, Subject);
                    if (BodyFilesCID == 0)
                    {
                        return false;
                    }
                    // The subject text is encoded as gb2312 and handed to rsToBin with the new
                    // body record ID and an .html extension.
                    System.Text.Encoding gb2312 = System.Text.Encoding.GetEncoding("gb2312");
                    //内部邮件以附件方式上传单据
                    byte[] tByte = gb2312.GetBytes(Subject);
                    ClToMod.rsToBin(ref tByte, BodyFilesCID, u_id, ".html", "Files", tempconn, "");
                    DataTable dt = M_AddMailTo(WriterUID, TargetPsw, BodyFilesCID, 0, 0, "", 0, WriterUName, 0, "提交", WriterUName, 24, 0, "", 0, "", "");
                    short OldBatch;
                    short Sequence;
                    // When no row comes back for the writer's entry, recipients and the log are
                    // skipped and the method still returns true.
                    if (dt != null)
                        if (dt.Rows.Count > 0)
                        {
                            // These columns must hold Int16 values, because unboxing with a
                            // (short) cast throws on any other type; the exception is then logged
                            // and false is returned.
                            OldBatch = (short)dt.Rows[0]["Batch"];
                            Sequence = (short)dt.Rows[0]["Sequence"];
                            CID = Convert.ToInt32(dt.Rows[0]["MailID"]);
                            M_UpdateProcessState(WriterUID, TargetPsw, BodyFilesCID, OldBatch, Sequence, 1);
                            M_Mail_Attach_Append(WriterUID, TargetPsw, BodyFilesCID, OldBatch, 0);
                            //发送到下一个部门
                            for (int i = 3; i < ss.Length; i++)
                            {
                                string PSName = ss[i];
                                i++;
                                string PSProcess = ss[i];
                                P_CTo_U(PSName);
                                if (u_id == 0)
                                {
                                    SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "M_NewMail_Exception:未传入用户名！" + PSName, "");
                                    return false;
                                }
                                M_AddMailTo(WriterUID, TargetPsw, BodyFilesCID, OldBatch, 0, "sms", 1, WriterUName, 0, PSProcess, u_cnname, 24, 2, u_mphone, u_id, u_mphone, Subject);
                                // Clearing u_id and u_mphone keeps a previous recipient's values
                                // from passing the next u_id check.
                                u_id = 0;
                                u_mphone = "";
                            }
                            //记录日志
                            M_NewDayBook(WriterUID, TargetPsw, BodyFilesCID, OldBatch, WriterUName, 1, CID, "");
                        }
                }
                catch (Exception e)
                {
                    // Any exception in the flow is written to the debug file and turns into a
                    // false result.
                    SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "M_NewMail_Exception", e.Message.ToString());
                    return false;
                }
                return true;
            }
            return false;
        }
        #endregion
        #region 内部Email使用附件管理
        /// <summary>
        /// 增加邮件附件
        /// </summary>
        public DataTable M_Mail_Attach_Append(int A_Uid, string A_Psw, int CID, short Batch, short OldBatch)
        {
            ZaltaTro.ClTo_M.Cls_Mail_Attach_Append mail_Attach = new ZaltaTro.ClTo_M.Cls_Mail_Attach_Append();
            mail_Attach.OperationUid = A_Uid;
            mail_Attach.Password = A_Psw;
            mail_Attach.CID = CID;
            mail_Attach.Batch = Batch;
            mail_Attach.OldBatch = OldBatch;
            mail_Attach.Para = 999;
            return mail_Attach.Mail_Attach_Append(tempconn);
        }
        #endregion
        #region 日志管理
        /// <summary>
        /// 日志管理
        /// </summary>
        public void M_NewDayBook(int A_Uid, string A_Psw, int CID, short Batch, string Author, short Sequence, int MailID, string Content)
        {
            int DayBookID = 0;
            DataTable dt = M_GetMailTo(CID, Batch);
            // Select picks the recipient rows whose MailID matches, and only the first match
            // supplies the log's process, address and description.
            DataRow[] drs = dt.Select("MailID=" + MailID);

            if (drs.Length > 0)
            {
                string mailTo = "";
                string type = "";
                string Subject = "";
                mailTo = drs[0]["Process"].ToString();
                type = drs[0]["Address"].ToString();
                Subject = drs[0]["Description"].ToString();
                DayBookID = M_AddDayBook(A_Uid, A_Psw, CID, Batch.ToString(), Sequence, MailID, Author, mailTo, type, Subject, 0, "", Content, 0);
            }
            // The content is stored only if a day-book row was created; with no matching row,
            // DayBookID stays 0 and nothing is written.
            if (DayBookID != 0)
            {
                System.Text.Encoding gb2312 = System.Text.Encoding.GetEncoding("gb2312");
                //内部邮件以附件方式上传单据
                byte[] tByte = gb2312.GetBytes(Content);
                ClToMod.rsToBin(ref tByte, DayBookID, A_Uid, ".htm", "DAYBOOKFILES", tempconn, "");
            }
        }
        #endregion
        #region 内部E-mail系统使用(第二阶段结束转移到邮件文件)
        /// <summary>
        /// 邮件转移
        /// </summary>
        /// <param name="Batch">收件人的批号</param>
        public void M_MailToFiles(int CID, short Batch)
        {
            ZaltaTro.ClTo_M.Cls_MailToFiles MailToFiles = new ZaltaTro.ClTo_M.Cls_MailToFiles();
            MailToFiles.CID = CID;
            MailToFiles.Batch = Batch;
            // Unlike the other methods, this one takes the user ID and password from the UID and
            // PSW properties, so both must be set before the call.
            MailToFiles.OperationUid = this.UID;
            MailToFiles.Password = this.PSW;
            MailToFiles.MailToFiles(tempconn);
        }
        #endregion
    }
}
