using System;
using System.Data;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_U;

namespace _mireMexSMS
{
    /// <summary>
    /// The procedures behind M_NewMail: the user a name stands for, the mail's body file, its
    /// MailTo rows, their process state and the daybook.
    /// </summary>
    public partial class DBMail
    {
        /// <summary>Looks the user name up: u_id (0 when there is none), u_name, u_cnname, u_mphone.</summary>
        private void P_CTo_U(string userName)
        {
            Cls_GetUsers users = new Cls_GetUsers();
            users.OperationUid = this.UID;
            users.Password = this.PSW;
            users.Mode = 0;
            users.Name = userName;
            DataTable dt = users.GetUsers(ref tempconn);
            u_id = 0;
            if (dt != null && dt.Rows.Count > 0)
            {
                u_id = Convert.ToInt32(dt.Rows[0]["UID"]);
                u_name = dt.Rows[0]["Name"].ToString();
                u_cnname = dt.Rows[0]["CName"].ToString();
                u_mphone = dt.Rows[0]["YDDH"].ToString();
            }
        }

        /// <summary>
        /// Catalogues the mail's body file (".html") in the writer's outbox (system parameter
        /// "gSend" + uid, as the site's SMS page files its copies) and gives its CID, 0 on failure.
        /// </summary>
        private int AddMailFile(string Author, int A_Uid, string A_Psw, string Subject)
        {
            Cls_GetSysPara sysPara = new Cls_GetSysPara();
            sysPara.OperationUid = A_Uid;
            sysPara.Password = A_Psw;
            sysPara.SysPara = "gSend" + A_Uid;
            string outbox = sysPara.GetSysPara(ref tempconn);
            Cls_AddFile file = new Cls_AddFile();
            file.OperationUid = A_Uid;
            file.Password = A_Psw;
            file.Operation = "新建";
            file.ToFolderID = string.IsNullOrEmpty(outbox) ? 0 : Convert.ToInt64(outbox);
            file.Subject = Subject;
            file.Suffix = ".html";
            file.Author = Author;
            file.FileDate = DateTime.Now.ToShortDateString();
            file.Emergency = "普通";
            file.MjID = 5;
            file.BGQX = 1;
            file.State = 3;
            file.Pages = 1;
            file.Quantity = 1;
            DataTable dt = file.AddFile(ref tempconn);
            if (dt != null && dt.Rows.Count > 0)
            {
                return Convert.ToInt32(dt.Rows[0]["ID"]);
            }
            return 0;
        }

        /// <summary>Adds a MailTo row (a step of the mail's process); the result holds Batch, Sequence and MailID.</summary>
        public DataTable M_AddMailTo(int A_Uid, string A_Psw, int CID, short Batch, short Sequence, string Mode, short IsAnswer, string Officer, short MailType, string Process, string Receiver, short Days, short SMS, string Mphone, int UID, string Tel, string Description)
        {
            Cls_AddMailTo mailTo = new Cls_AddMailTo();
            mailTo.OperationUid = A_Uid;
            mailTo.Password = A_Psw;
            mailTo.CID = CID;
            mailTo.Batch = Batch;
            mailTo.Sequence = Sequence;
            mailTo.Mode = Mode;
            mailTo.IsAnswer = IsAnswer;
            mailTo.Officer = Officer;
            mailTo.MailType = MailType;
            mailTo.Process = Process;
            mailTo.Receiver = Receiver;
            mailTo.Days = Days;
            mailTo.SMS = SMS;
            mailTo.Mphone = Mphone;
            mailTo.UID = UID;
            mailTo.Tel = Tel;
            mailTo.Description = Description;
            mailTo.MailToTime = DateTime.Now;
            return mailTo.AddMailTo(ref tempconn);
        }

        public void M_UpdateProcessState(int A_Uid, string A_Psw, int CID, short Batch, short Sequence, short ProcessState)
        {
            Cls_UpdateProcessState state = new Cls_UpdateProcessState();
            state.OperationUid = A_Uid;
            state.Password = A_Psw;
            state.CID = CID;
            state.Batch = Batch;
            state.Sequence = Sequence;
            state.ProcessState = ProcessState;
            state.UpdateProcessState(ref tempconn);
        }

        /// <summary>The MailTo rows of the mail's batch.</summary>
        public DataTable M_GetMailTo(int CID, short Batch)
        {
            Cls_GetMailTo mailTo = new Cls_GetMailTo();
            mailTo.OperationUid = this.UID;
            mailTo.Password = this.PSW;
            mailTo.CID = CID;
            mailTo.Batch = Batch;
            return mailTo.GetMailTo(ref tempconn);
        }

        /// <summary>Adds a daybook entry for the mail and gives its ID, 0 on failure.</summary>
        public int M_AddDayBook(int A_Uid, string A_Psw, int CID, string Batch, short Sequence, int MailID, string Author, string Process, string Address, string Subject, int SendTo, string Mphone, string Description, short SMS)
        {
            Cls_AddDayBook dayBook = new Cls_AddDayBook();
            dayBook.OperationUid = A_Uid;
            dayBook.Password = A_Psw;
            dayBook.CID = CID;
            dayBook.Time = DateTime.Now.ToString();
            dayBook.Batch = Batch;
            dayBook.Sequence = Sequence;
            dayBook.MailID = MailID;
            dayBook.Author = Author;
            dayBook.Process = Process;
            dayBook.Address = Address;
            dayBook.Subject = Subject;
            dayBook.SendTo = SendTo;
            dayBook.Mphone = Mphone;
            dayBook.Description = Description;
            dayBook.SMS = SMS;
            DataTable dt = dayBook.AddDayBook(ref tempconn);
            if (dt != null && dt.Rows.Count > 0)
            {
                return Convert.ToInt32(dt.Rows[0]["ID"]);
            }
            return 0;
        }
    }
}
