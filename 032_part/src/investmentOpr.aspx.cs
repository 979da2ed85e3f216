/*
 * Edit form for records belonging to the parent given by the CID query-string value. On first load
 * with action=upd it reads one record (by CID and ID) into the form controls, then hides the
 * delete and update buttons the user has no right to use. Each button handler re-checks its right,
 * then builds a Cls_DwtzInfo from the query string, the posted fields and the user's UID and
 * password, sets an Operation string and runs it on a fresh connection. A new record takes the
 * sequence after the last existing row, and an edit reuses the sequence that show stored in
 * hid_Seq. After a change the page emits a startup script that calls refreshPgee on the parent
 * window.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

using System.Data.SqlClient;
using GARRAVEX.System;
using static ZaltaTro.ClTo_D;
using GARRAVEX.UserConn;
using static ZaltaTro.ClTo_G;

public partial class TWInfoManagement_investmentOpr : System.Web.UI.Page
{
    /// <summary>
    /// Supplies the connection, the server and database names, and the current user's UID and
    /// password for every data call.
    /// </summary>
    UserConn uc = new UserConn();
    /// <summary>
    /// Shared by all methods: each one replaces it with a fresh connection from uc, passes it by
    /// ref and closes it before returning, so no connection stays open between calls.
    /// </summary>
    SqlConnection cnn = new SqlConnection();
    /// <summary>
    /// Parallel with Arr_FName: index i holds the header text for the field named at index i of
    /// Arr_FName.
    /// </summary>
    private string[] Arr_FcnName;
    private string[] Arr_FName;
    protected void Page_Load(object sender, EventArgs e)
    {
        // Runs only on the first request, so a postback's submitted edits are not overwritten by
        // the stored values.
        if (!this.Page.IsPostBack)
        {
            string act = Request.QueryString["action"];
            // Only this action loads a record; any other or missing action leaves the controls at
            // their markup defaults.
            if (act == "upd")
            {
                 show();
                 // Hiding only sets CSS display, so Del and Upd repeat the right check when they
                 // are posted.
                 if (this.DelRight() == false)
                 {
                     this.Button3.Style.Add("display", "none");
                 }
                 if (this.UpdRight() == false)
                 {
                     this.but_updEntrance.Style.Add("display", "none");
                 }
                
            }
        }
        
        
    }
    private void GetFcnName()
    {
        cnn = uc.GetSqlDBconn();
        GetQuatatix_Sys getloa_syspara = new GetQuatatix_Sys();
        Cls_DwtzFCName dwtzfcname = new Cls_DwtzFCName();
        // The ID that selects the name set comes from the system parameter DwTzFNameTWid; text
        // that is not numeric makes Convert.ToInt64 throw FormatException.
        dwtzfcname.ID = Convert.ToInt64(getloa_syspara.GetSysPara(uc.SerSVName, uc.SerDBName, "DwTzFNameTWid"));
        DataTable dt = dwtzfcname.DwtzFCName(ref cnn);
        cnn.Close();

        // Both arrays are sized from the row count, so an empty table gives empty arrays.
        Arr_FcnName = new string[dt.Rows.Count];
        Arr_FName = new string[dt.Rows.Count];
        for (int i = 0; i < dt.Rows.Count; i++)
        {
            Arr_FcnName[i] = Convert.ToString(dt.Rows[i]["FCName"]);
            Arr_FName[i] = Convert.ToString(dt.Rows[i]["FName"]);
        }
    }
     /// <summary>
     /// Relies on GetFcnName having filled the two arrays; if they are still null, reading Length
     /// throws NullReferenceException.
     /// </summary>
     protected void SetList()
    {
        DT_CIDTz();
        for (int i = 0; i < Arr_FcnName.Length; i++)
        {
            BoundColumn bc = new BoundColumn();
            bc.DataField = Arr_FName[i];
            bc.HeaderText = Arr_FcnName[i];
            // {0:d} uses the current culture's short date pattern, as show does with
            // ToShortDateString.
            if (Arr_FName[i] == "TzDate")
                bc.DataFormatString = "{0:d}";

        }
    }
     private DataView DT_IDTz(long id)
     {

         cnn = uc.GetSqlDBconn();
         Cls_DwtzInfo dwtzinfo = new Cls_DwtzInfo();
         dwtzinfo.ID = id;
         dwtzinfo.CID = Convert.ToInt64(Request.QueryString["CID"]);
         dwtzinfo.TzDate = System.DateTime.Now;
         dwtzinfo.OperationUid = uc.UserUID;
         dwtzinfo.Password = uc.UserPsw;

         dwtzinfo.Operation = "GetCID";

         DataTable dt = dwtzinfo.DwtzInfo(ref cnn);
         cnn.Close();
         return dt.DefaultView;
     }

     private DataView DT_CIDTz()
     {

         cnn = uc.GetSqlDBconn();

         Cls_DwtzInfo dwtzinfo = new Cls_DwtzInfo();

         dwtzinfo.CID = Convert.ToInt64(Request.QueryString["CID"]);
         dwtzinfo.TzDate = System.DateTime.Now;
         dwtzinfo.OperationUid = uc.UserUID;
         dwtzinfo.Password = uc.UserPsw;

         dwtzinfo.Operation = "GetCID";

         DataTable dt = dwtzinfo.DwtzInfo(ref cnn);
         cnn.Close();
         return dt.DefaultView;
     }
     /// <summary>
     /// Runs the same GetCID lookup as the parameterless overload but takes CID as an argument and
     /// returns the table, so Add can read the row count and the last Seq.
     /// </summary>
     private DataTable DT_CIDTz(long CID)
     {

         cnn = uc.GetSqlDBconn();

         Cls_DwtzInfo dwtzinfo = new Cls_DwtzInfo();

         dwtzinfo.CID = CID;
         dwtzinfo.TzDate = System.DateTime.Now;
         dwtzinfo.OperationUid = uc.UserUID;
         dwtzinfo.Password = uc.UserPsw;

         dwtzinfo.Operation = "GetCID";

         DataTable dt = dwtzinfo.DwtzInfo(ref cnn);
         cnn.Close();
         return dt;
     }

     private void show()
     {

         cnn = uc.GetSqlDBconn();

         Cls_DwtzInfo dwtzinfo = new Cls_DwtzInfo();

         // A missing CID or ID converts to 0 instead of throwing, because Convert.ToInt64 returns
         // 0 for a null string.
         dwtzinfo.CID = Convert.ToInt64(Request.QueryString["CID"]);
         dwtzinfo.ID = Convert.ToInt64(Request.QueryString["ID"]);
         dwtzinfo.TzDate = System.DateTime.Now;
         dwtzinfo.OperationUid = uc.UserUID;
         dwtzinfo.Password = uc.UserPsw;

         dwtzinfo.Operation = "GetID";

         DataTable dt = dwtzinfo.DwtzInfo(ref cnn);
         cnn.Close();

         // Assumes GetID returned a row; an empty table throws IndexOutOfRangeException here. Seq
         // goes into a hidden field so Upd gets it back on postback.
         this.hid_Seq.Value = Convert.ToString(dt.Rows[0]["Seq"]);
         this.txt_TzXM.Value = Convert.ToString(dt.Rows[0]["TzXM"]);
         this.txt_TzDate.Value = Convert.ToDateTime(dt.Rows[0]["TzDate"]).ToShortDateString();
        
         // Values are compared as strings; if no item matches, the selection is left as it was.
         foreach (ListItem item in sel_TzDW.Items)
         {
             if (item.Value == Convert.ToString(dt.Rows[0]["TzDW"]))
                 item.Selected = true;
         }
        
         this.txt_TzJe1.Value = Convert.ToString(dt.Rows[0]["TzJe1"]);
         this.txt_TzJe4.Value = Convert.ToString(dt.Rows[0]["TzJe4"]);
         this.txt_TzJe2.Value = Convert.ToString(dt.Rows[0]["TzJe2"]);
         this.txt_TzJe3.Value = Convert.ToString(dt.Rows[0]["TzJe3"]);
         
         this.txt_desc.Value = Convert.ToString(dt.Rows[0]["Desc1"]);
     }
     protected void Add(object sender, System.EventArgs e)
     {
         // The right is checked on every request; without this check the handler would run for
         // anyone able to post the form.
         if (this.AddRight() == false)
         {
             return;
         }

         DataTable dt = DT_CIDTz(Convert.ToInt64(Request.QueryString["CID"]));
         if (dt.Rows.Count > 0)
         {
             // Takes the Seq of the last row returned and adds one: rows with Seq 1, 2, 3 give 4,
             // and an empty table gives 1. Results above 32767 make Convert.ToInt16 throw
             // OverflowException.
             Int16 tseq = Convert.ToInt16(dt.Rows[dt.Rows.Count - 1]["seq"]);
             tseq = Convert.ToInt16(tseq + 1);
             AddTz(tseq);
         }
         else
             AddTz(1);

         // The startup script calls refreshPgee on the parent window, so the containing page can
         // refresh after the change.
         this.Page.ClientScript.RegisterStartupScript(this.GetType(), "Add", "<script>parent.refreshPgee();</script>");
     }

     private void AddTz(Int16 seq)
     {
         cnn = uc.GetSqlDBconn();

         Cls_DwtzInfo dwtzinfo = new Cls_DwtzInfo();

         dwtzinfo.CID = Convert.ToInt64(Request.QueryString["CID"]);
         dwtzinfo.Seq = seq;
         dwtzinfo.TzDate = Convert.ToDateTime(Request["txt_TzDate"]);
         dwtzinfo.TzXM = Request["txt_TzXM"];
         // Read from Request.Form only, so the select must be posted under the name sel_TzDw.
         dwtzinfo.TzDw = Request.Form["sel_TzDw"];
         dwtzinfo.TzJe1 = Convert.ToDouble(Request["txt_TzJe1"]);
         dwtzinfo.TzJe4 = Convert.ToDouble(Request["txt_TzJe4"]);
         dwtzinfo.TzJe2 = Convert.ToDouble(Request["txt_TzJe2"]);
         dwtzinfo.TzJe3 = Convert.ToDouble(Request["txt_TzJe3"]);
         dwtzinfo.Desc1 = Request["txt_desc"];
         dwtzinfo.OperationUid = uc.UserUID;
         dwtzinfo.Password = uc.UserPsw;

         // Sends the same Operation string as UpdTz but leaves ID unset.
         dwtzinfo.Operation = "Update";

         dwtzinfo.DwtzInfo(ref cnn);
         cnn.Close();

     }
     protected void Upd(object sender, System.EventArgs e)
     {
         if (this.UpdRight() == false)
         {
             return;
         }
         // show filled hid_Seq on the first load; if the field is absent, Convert.ToInt16 yields
         // 0.
         Int16 tseq = Convert.ToInt16(Request["hid_Seq"]);


         UpdTz(tseq);
         if (tseq == 1)
        {
             UpdTz(1);
        }
         this.Page.ClientScript.RegisterStartupScript(this.GetType(), "Upd", "<script>parent.refreshPgee();</script>");
     }

    
    private void UpdTz(Int16 seq)
     {
         cnn = uc.GetSqlDBconn();

         Cls_DwtzInfo dwtzinfo = new Cls_DwtzInfo();

         dwtzinfo.CID = Convert.ToInt64(Request.QueryString["CID"]);
         // The query-string ID names the record to change; Seq passes through unchanged from the
         // hidden field.
         dwtzinfo.ID = Convert.ToInt64(Request.QueryString["ID"]);
         dwtzinfo.Seq = seq;
         dwtzinfo.TzDate = Convert.ToDateTime(Request["txt_TzDate"]);
         dwtzinfo.TzXM = Request["txt_TzXM"];
         dwtzinfo.TzDw = Request.Form["sel_TzDw"];
         dwtzinfo.TzJe1 = Convert.ToDouble(Request["txt_TzJe1"]);
         dwtzinfo.TzJe4 = Convert.ToDouble(Request["txt_TzJe4"]);
         dwtzinfo.TzJe2 = Convert.ToDouble(Request["txt_TzJe2"]);
         dwtzinfo.TzJe3 = Convert.ToDouble(Request["txt_TzJe3"]);
         dwtzinfo.Desc1 = Request["txt_desc"];
         dwtzinfo.OperationUid = uc.UserUID;
         dwtzinfo.Password = uc.UserPsw;

         dwtzinfo.Operation = "Update";

         dwtzinfo.DwtzInfo(ref cnn);
         cnn.Close();

     }

     private void DelCIDTz()
     {

         cnn = uc.GetSqlDBconn();

         Cls_DwtzInfo dwtzinfo = new Cls_DwtzInfo();


         dwtzinfo.CID = Convert.ToInt64(Request.QueryString["CID"]);
         dwtzinfo.TzDate = System.DateTime.Now;
         dwtzinfo.OperationUid = uc.UserUID;
         dwtzinfo.Password = uc.UserPsw;


         dwtzinfo.Operation = "DelCID";

         dwtzinfo.DwtzInfo(ref cnn);
         cnn.Close();



     }
     private void DelIDTz(long id)
     {

         cnn = uc.GetSqlDBconn();

         Cls_DwtzInfo dwtzinfo = new Cls_DwtzInfo();

         dwtzinfo.ID = id;
         dwtzinfo.CID = Convert.ToInt64(Request.QueryString["CID"]);
         dwtzinfo.TzDate = System.DateTime.Now;
         dwtzinfo.OperationUid = uc.UserUID;
         dwtzinfo.Password = uc.UserPsw;


         dwtzinfo.Operation = "DelID";

         dwtzinfo.DwtzInfo(ref cnn);
         cnn.Close();



     }


     /// <summary>
     /// Deletes only the one record named by the query-string ID within CID, through the DelID
     /// operation, then refreshes the parent as Add does.
     /// </summary>
     protected void Del(object sender, System.EventArgs e)
     {
         if (this.DelRight() == false)
         {
             return;
         }

         cnn = uc.GetSqlDBconn();

         Cls_DwtzInfo dwtzinfo = new Cls_DwtzInfo();

         dwtzinfo.ID = Convert.ToInt64(Request.QueryString["ID"]);
         dwtzinfo.CID = Convert.ToInt64(Request.QueryString["CID"]);
         dwtzinfo.TzDate = System.DateTime.Now;
         dwtzinfo.OperationUid = uc.UserUID;
         dwtzinfo.Password = uc.UserPsw;


         dwtzinfo.Operation = "DelID";

         dwtzinfo.DwtzInfo(ref cnn);
         cnn.Close();

         this.Page.ClientScript.RegisterStartupScript(this.GetType(), "Del", "<script>parent.refreshPgee();</script>");
     }
     /// <summary>
     /// Each right method runs its own Cls_GetRight lookup keyed by the query-string CID on a fresh
     /// connection, so Page_Load makes two lookups and each handler makes one more; this one
     /// returns CanNewFile.
     /// </summary>
     public bool AddRight()
     {

         cnn = uc.GetSqlDBconn();

         Cls_GetRight getright = new Cls_GetRight();
         getright.ID = Convert.ToInt32(Request.QueryString["CID"]);
         getright.GetRight(ref cnn);
         cnn.Close();
         return getright.CanNewFile;
     }
     /// <summary>
     /// Returns CanDelFile, which decides both whether the delete button is shown and whether Del
     /// runs.
     /// </summary>
     public bool DelRight()
     {

         cnn = uc.GetSqlDBconn();

         Cls_GetRight getright = new Cls_GetRight();
         getright.ID = Convert.ToInt32(Request.QueryString["CID"]);
         getright.GetRight(ref cnn);
         cnn.Close();
         return getright.CanDelFile;
     }
     /// <summary>
     /// Returns CanWrite, which decides both whether the update button is shown and whether Upd
     /// runs.
     /// </summary>
     public bool UpdRight()
     {
         cnn = uc.GetSqlDBconn();

         Cls_GetRight getright = new Cls_GetRight();
         getright.ID = Convert.ToInt32(Request.QueryString["CID"]);
         getright.GetRight(ref cnn);
         cnn.Close();
         return getright.CanWrite;
     }
}
