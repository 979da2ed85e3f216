/*
 * Handles mail routing and day-book records on top of UserConn. Each public method builds one
 * data-access object and stamps it with the inherited UserUID and UserPsw, plus UserCName where an
 * officer or author is recorded. It then opens a connection through GetSqlDBconn, makes one call
 * and closes the connection. NewDayBook and NewDayBookFile first read the mail-to rows for a CID
 * and Batch, pick the row with the given MailID and pass its fields to AddDayBook. Day-book bodies
 * are stored as gb2312 bytes with a .htm suffix through rsToBin, and GetDayBookFileStr decodes
 * them back.
 */
using System;
using System.Data.SqlClient;
using System.Data;

namespace GARRAVEX.ProcessMail
{
    public class MailBase : UserConn.UserConn
    {
        /// <summary>
        /// Set by AddDayBook_EidtTag and read by AddDayBook. They stay until overwritten, so the
        /// tag applies to every later matching AddDayBook on the same instance.
        /// </summary>
        private long AddDayBook_MailID = 0;
        private string AddDayBook_Tag = "";
        public MailBase()
        {
        }

        /// <summary>
        /// Fetches the attachment table for one CID, Batch and Sequence. The table is returned as
        /// the data object produced it.
        /// </summary>
        public DataTable GetMail_Attach(long CID, short Batch, short Sequence)
        {
            ZaltaTro.ClTo_G.Cls_GetMail_Attach ClassObj = new ZaltaTro.ClTo_G.Cls_GetMail_Attach();
            DataTable _Result;

            SqlConnection CONN = new SqlConnection();
            ClassObj.CID = CID;
            ClassObj.Batch = Batch;
            ClassObj.Sequence = Sequence;

            ClassObj.OperationUid = this.UserUID;
            ClassObj.Password = this.UserPsw;
            CONN = GetSqlDBconn();
            _Result = ClassObj.GetMail_Attach(ref CONN);
            CONN.Close();
            CONN = null;


            return _Result;
        }

        /// <summary>
        /// Officer comes from the logged-in user's UserCName rather than a parameter, and
        /// MailToTime is stamped with the server's local DateTime.Now.
        /// </summary>
        public System.Data.DataTable AddMailTo(long CID, Int16 Batch, Int16 Sequence, string Mode, Int16 IsAnswer, Int16 MailType, string Process, string Receiver, short Days, short SMS, string Mphone, int UID, string Address, string Description, string Tel, string ProcessDesc)
        {
            ZaltaTro.ClTo_A.Cls_AddMailTo ClassObj = new ZaltaTro.ClTo_A.Cls_AddMailTo();
            SqlConnection CONN = new SqlConnection();
            ClassObj.OperationUid = this.UserUID;
            ClassObj.Password = this.UserPsw;
            ClassObj.CID = CID;
            ClassObj.Batch = Batch;
            ClassObj.Address = Address;
            ClassObj.Sequence = Sequence;
            ClassObj.Description = Description;
            ClassObj.Officer = this.UserCName;
            ClassObj.Mode = Mode;
            ClassObj.ProcessDesc = ProcessDesc;
            ClassObj.IsAnswer = IsAnswer;
            ClassObj.MailType = MailType;
            ClassObj.Process = Process;
            ClassObj.Receiver = Receiver;
            ClassObj.MailToTime = DateTime.Now;
            ClassObj.Days = Days;
            ClassObj.SMS = SMS;
            ClassObj.Mphone = Mphone;
            ClassObj.UID = UID;
            ClassObj.Tel = Tel;

            CONN = GetSqlDBconn();
            DataTable ResultDT = ClassObj.AddMailTo(ref CONN);
            CONN.Close();
            CONN = null;
            return ResultDT;
        }



        public System.Data.DataTable GetMailTo(long CID, Int16 Batch)
        {
            DataTable _Result;
            ZaltaTro.ClTo_G.Cls_GetMailTo ClassObj = new ZaltaTro.ClTo_G.Cls_GetMailTo();
            SqlConnection CONN = new SqlConnection();
            ClassObj.OperationUid = this.UserUID;
            ClassObj.Password = this.UserPsw;
            ClassObj.CID = CID;
            ClassObj.Batch = Batch;

            CONN = GetSqlDBconn();
            _Result = ClassObj.GetMailTo(ref CONN);
            CONN.Close();
            CONN = null;
            return _Result;
        }




        /// <summary>
        /// This overload sends the MailId in the CID field with Batch fixed to -9999. That is how
        /// it differs from the (CID, Batch) overload, which shares the same data object.
        /// </summary>
        public System.Data.DataTable GetMailTo(long MailId)
        {
            DataTable _Result;
            ZaltaTro.ClTo_G.Cls_GetMailTo ClassObj = new ZaltaTro.ClTo_G.Cls_GetMailTo();
            SqlConnection CONN = new SqlConnection();
            ClassObj.OperationUid = this.UserUID;
            ClassObj.Password = this.UserPsw;
            ClassObj.CID = MailId;
            ClassObj.Batch = -9999;
            CONN = GetSqlDBconn();
            _Result = ClassObj.GetMailTo(ref CONN);
            CONN.Close();
            CONN = null;
            return _Result;
        }



        /// <summary>
        /// This overload also sends MailID. The four-argument overload below leaves MailID unset on
        /// the data object.
        /// </summary>
        public void UpdateProcessState(long CID, Int16 Batch, Int16 Sequence, long MailId, Int16 ProcessState)
        {
            ZaltaTro.ClTo_U.Cls_UpdateProcessState ClassObj = new ZaltaTro.ClTo_U.Cls_UpdateProcessState();
            SqlConnection CONN = new SqlConnection();
            ClassObj.OperationUid = this.UserUID;
            ClassObj.Password = this.UserPsw;
            ClassObj.CID = CID;
            ClassObj.Batch = Batch;
            ClassObj.MailID = MailId;
            ClassObj.Sequence = Sequence;
            ClassObj.ProcessState = ProcessState;
            CONN = GetSqlDBconn();
            ClassObj.UpdateProcessState(ref CONN);
            CONN.Close();
            CONN = null;
        }

        public void UpdateProcessState(long CID, Int16 Batch, Int16 Sequence, Int16 ProcessState)
        {
            ZaltaTro.ClTo_U.Cls_UpdateProcessState ClassObj = new ZaltaTro.ClTo_U.Cls_UpdateProcessState();
            SqlConnection CONN = new SqlConnection();
            ClassObj.OperationUid = this.UserUID;
            ClassObj.Password = this.UserPsw;
            ClassObj.CID = CID;
            ClassObj.Batch = Batch;
            ClassObj.Sequence = Sequence;
            ClassObj.ProcessState = ProcessState;
            CONN = GetSqlDBconn();
            ClassObj.UpdateProcessState(ref CONN);
            CONN.Close();
            CONN = null;
        }

        /// <summary>
        /// Returns an empty string unless the first row has a .htm or .txt suffix (compared
        /// case-insensitively) and non-DBNull ConTent. Only the first row is read, and other
        /// suffixes always give an empty string.
        /// </summary>
        public string GetDayBookFileStr(long CID, Int32 DayBookID)
        {
            string str = string.Empty;
            DataTable tempdt;
            SqlConnection CONN = new SqlConnection();
            ZaltaTro.ClTo_G.Cls_GetDayBookFile ClassObj = new ZaltaTro.ClTo_G.Cls_GetDayBookFile();
            ClassObj.OperationUid = this.UserUID;
            ClassObj.Password = this.UserPsw;
            ClassObj.CID = CID;
            ClassObj.DayBookID = DayBookID;
            CONN = GetSqlDBconn();
            tempdt = ClassObj.GetDayBookFile(ref CONN);
            CONN.Close();
            CONN = null;
            if (tempdt.Rows.Count > 0)
            {
                bool isstring = false;
                if (tempdt.Rows[0]["suffix"].ToString().ToLower() == ".htm"
                    || tempdt.Rows[0]["suffix"].ToString().ToLower() == ".txt")
                {
                    isstring = true;
                }
                if (!Convert.IsDBNull(tempdt.Rows[0]["ConTent"]))
                {
                    if (isstring)
                    {
                        byte[] mybyte = (Byte[])tempdt.Rows[0]["ConTent"];
                        // Decodes with gb2312, the same encoding NewDayBookFile and DayBookFile
                        // use when storing bodies, so text written there reads back unchanged.
                        System.Text.Encoding coder = System.Text.Encoding.GetEncoding("gb2312");
                        str = coder.GetString(mybyte);
                        if (tempdt.Rows[0]["suffix"].ToString().ToLower() == ".txt")
                        {

                            // Only CRLF pairs become <br>, so a .txt body with bare \n line breaks
                            // keeps them as they are.
                            str = str.Replace("\r\n", "<br>");
                        }

                    }
                }
            }
            return str;
        }

        /// <summary>
        /// Creates a day-book entry from the matching mail-to row. If an Id comes back, it rewrites
        /// Postil through ReplaceStrImg with that Id and the uploaded files, then stores the result
        /// as gb2312 .htm content in DAYBOOKFILES. When no row matches or AddDayBook returns 0,
        /// nothing is stored.
        /// </summary>
        public void NewDayBookFile(long CID, Int16 Batch, Int16 Sequence, Int32 MailID, string Postil, System.Web.HttpFileCollection FilesList, string ARC)
        {
            long Id = 0;
            System.Data.DataTable DT;
            DT = GetMailTo(CID, Batch);
            System.Data.DataRow[] Row;
            // The filter is built by concatenation, so MailID 42 gives "MailID=42". Only the first
            // matching row is used.
            Row = DT.Select("MailID=" + MailID);
            if (Row.Length > 0)
            {
                string Process;
                string address, description;
                Process = Row[0]["Process"].ToString();
                address = Row[0]["Address"].ToString();
                description = Row[0]["Description"].ToString();
                // Batch is passed on as its string form, with SMS 0, empty Mphone and Subject, and
                // SendTo 0.
                Id = AddDayBook(CID, Batch.ToString(), Sequence, MailID, Process, address, description, 0, "", "", 0);
            }
            if (Id != 0)
            {

                string tempArc = ARC;
                SqlConnection CONN = new SqlConnection();
                CONN = GetSqlDBconn();
                GARRAVEX.Html.ReplaceImg ReplClassObj = new GARRAVEX.Html.ReplaceImg();
                Postil = ReplClassObj.ReplaceStrImg(Postil, Id, FilesList);

                System.Text.Encoding coder = System.Text.Encoding.GetEncoding("gb2312");
                Byte[] bytes = coder.GetBytes(Postil);
                ZaltaTro.ClToMod.rsToBin(ref bytes, Id, this.UserUID, ".htm", "DAYBOOKFILES", CONN, tempArc, 0);
                CONN.Close();
                CONN = null;
            }
        }

        /// <summary>
        /// Same lookup as NewDayBookFile without storing a body. It returns 0 when no row matches
        /// or the insert returns no row.
        /// </summary>
        public long NewDayBook(long CID, Int16 Batch, Int16 Sequence, Int32 MailID)
        {
            long Id = 0;
            System.Data.DataTable DT;
            DT = GetMailTo(CID, Batch);
            System.Data.DataRow[] Row;
            Row = DT.Select("MailID=" + MailID);
            if (Row.Length > 0)
            {
                string Process;
                string address, description;
                Process = Row[0]["Process"].ToString();
                address = Row[0]["Address"].ToString();
                description = Row[0]["Description"].ToString();
                Id = AddDayBook(CID, Batch.ToString(), Sequence, MailID, Process, address, description, 0, "", "", 0);
            }

            return Id;

        }

        /// <summary>
        /// Uses the caller's Process instead of the row's. Process also decides whether AddDayBook
        /// appends the stored tag.
        /// </summary>
        public long NewDayBook(long CID, Int16 Batch, Int16 Sequence, Int32 MailID, string Process)
        {
            long Id = 0;
            System.Data.DataTable DT;
            DT = GetMailTo(CID, Batch);
            System.Data.DataRow[] Row;
            Row = DT.Select("MailID=" + MailID);
            if (Row.Length > 0)
            {
                string address, description;
                address = Row[0]["Address"].ToString();
                description = Row[0]["Description"].ToString();
                Id = AddDayBook(CID, Batch.ToString(), Sequence, MailID, Process, address, description, 0, "", "", 0);
            }

            return Id;

        }


        /// <summary>
        /// Stores Postil directly under an existing DayBookID. Unlike NewDayBookFile, there is no
        /// mail-to lookup and no image rewriting.
        /// </summary>
        public void DayBookFile(long DayBookID, string Postil, string ARC)
        {
           
                string tempArc = ARC;
                SqlConnection CONN = new SqlConnection();
                CONN = GetSqlDBconn();
                
                System.Text.Encoding coder = System.Text.Encoding.GetEncoding("gb2312");
                Byte[] bytes = coder.GetBytes(Postil);
                ZaltaTro.ClToMod.rsToBin(ref bytes, DayBookID, this.UserUID, ".htm", "DAYBOOKFILES", CONN, tempArc, 0);
                CONN.Close();
                CONN = null;
            
          
        }



      


        public void AddDayBook_EidtTag(int MailID,string Tag)
        {
            AddDayBook_MailID = MailID;
            AddDayBook_Tag = Tag;
        }

        /// <summary>
        /// Records one day-book entry, with Author set to UserCName and Time set to DateTime.Now in
        /// the current culture's string format. It returns the ID from the first result row, or 0
        /// when the table is empty.
        /// </summary>
        public long AddDayBook(long CID, string Batch, Int16 Sequence, Int32 MailID, string Process, string Address, string Description, Int16 SMS, string Mphone, string Subject, Int16 SendTo)
        {
            ZaltaTro.ClTo_A.Cls_AddDayBook ClassObj = new ZaltaTro.ClTo_A.Cls_AddDayBook();
            ClassObj.MailID = MailID;
            ClassObj.Address = Address;
            ClassObj.Author = this.UserCName;
            ClassObj.Batch = Batch;
            ClassObj.CID = CID;
            ClassObj.Description = Description;
            ClassObj.OperationUid = this.UserUID;
            ClassObj.Password = this.UserPsw;
            ClassObj.Time = DateTime.Now.ToString();
            ClassObj.SMS = SMS;
            ClassObj.Mphone = Mphone;
            ClassObj.Process = Process;
            ClassObj.Subject = Subject;
            ClassObj.SendTo = SendTo;
            ClassObj.Sequence = Sequence;
            // When MailID equals the one stored by AddDayBook_EidtTag and Process is that exact
            // literal, the tag is appended to Address. Address "A" with tag "T" becomes "A,###T".
            if (MailID == AddDayBook_MailID && Process == "编号")
            {
                ClassObj.Address = ClassObj.Address + ",###" + AddDayBook_Tag;
            }
            System.Data.SqlClient.SqlConnection CONN = new System.Data.SqlClient.SqlConnection();
            CONN = GetSqlDBconn();
            System.Data.DataTable dt = ClassObj.AddDayBook(ref CONN);
            CONN.Close();
            CONN = null;
            if (dt.Rows.Count > 0)
            {
                return Convert.ToInt64(dt.Rows[0]["ID"]);
            }
            else
            {
                return 0;
            }


        }

        /// <summary>
        /// Deletes the attachments for one CID, Batch and Sequence. Unlike the other calls, this
        /// connection is passed by value rather than by ref.
        /// </summary>
        public void DelMail_Att(long CID, Int16 Batch, Int16 Sequence)
        {
            ZaltaTro.ClTo_D.Cls_DelMail_Attach ClassObj = new ZaltaTro.ClTo_D.Cls_DelMail_Attach();
            SqlConnection CONN = new SqlConnection();
            ClassObj.CID = CID;
            ClassObj.Batch = Batch;
            ClassObj.Sequence = Sequence;
            ClassObj.OperationUid = this.UserUID;
            ClassObj.Password = this.UserPsw;
            CONN = GetSqlDBconn();
            ClassObj.DelMail_Attach(CONN);
            CONN.Close();
            CONN = null;
        }

        /// <summary>
        /// Removes the mail-to entry identified by CID, Batch, Sequence and MailID, using the
        /// current user's credentials.
        /// </summary>
        public void DelMailtoBatchSequence(long CID, Int16 Batch, Int16 Sequence, Int32 MailID)
        {
            ZaltaTro.ClTo_D.Cls_DelMailtoBatchSequence ClassObj = new ZaltaTro.ClTo_D.Cls_DelMailtoBatchSequence();
            SqlConnection CONN = new SqlConnection();
            ClassObj.CID = CID;
            ClassObj.Batch = Batch;
            ClassObj.Sequence = Sequence;
            ClassObj.MailID = MailID;

            ClassObj.OperationUid = this.UserUID;
            ClassObj.Password = this.UserPsw;
            CONN = GetSqlDBconn();
            ClassObj.DelMailtoBatchSequence(ref CONN);
            CONN.Close();
            CONN = null;
        }
    }

}
