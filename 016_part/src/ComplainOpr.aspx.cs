/*
 * Code-behind for a case-handling page that takes a complaint case through three stages, chosen by
 * the query-string "type": Register, ExaApp and Transact. Page_Load reads the catalog record named
 * by the query-string CID into the form and hides the update and delete buttons when the rights
 * checks fail. The postback handlers create entries and set other fields, and they move "处理情况"
 * from "审批中..." to "办理中..." to "办理完毕". Each long text is saved as a GB2312 daybook file, and that
 * daybook's ID is stored in an other field named after the text; the show methods follow that ID
 * to read the text back. Every backend helper replaces the shared cnn field with a new connection
 * and closes it before returning.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Web.SessionState;
using System.Web.Security;
using System.Web.Profile;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Text;
using Ajax;
using GARRAVEX.Catalog;
using GARRAVEX.System;
using GARRAVEX.DbFun;
using GARRAVEX.UserConn;
using ZaltaTro;

public partial class TWInfoManagement_ComplainOpr : System.Web.UI.Page
{
    /// <summary>
    /// Supplies the connection, user UID, password and display name that every backend call in this
    /// page passes along.
    /// </summary>
    UserConn uc = new UserConn();
    /// <summary>
    /// Shared by all helpers; each one reassigns it before use, so a helper must close it before
    /// calling another helper.
    /// </summary>
    private SqlConnection cnn;
    /// <summary>
    /// These public fields are only set by the show methods from the catalog row; nothing in this
    /// class reads them.
    /// </summary>
    public string TSorTB;//台商或台胞
    public string area;//地区
    public string caseSource;//案件来源
    public string caseKind;//案件种类
    public string caseProperty;//案件性质
    public string caseClose;//是否结案
    protected void Page_Load(object sender, EventArgs e)
    {
        Ajax.Utility.RegisterTypeForAjax(typeof(TWInfoManagement_ComplainOpr));
        string action = Request.QueryString["action"];
        string type = Request.QueryString["type"];
        // Only the Register and RegisterS combination is treated as new, so every other Register
        // action needs an existing CID with a catalog row, or Rows[0] throws.
        if (type=="Register"&&action!="RegisterS") //登记且非新建时，读取信息
        {
            showRegisterInfo();
            // DelRight and UpdRight each run their own rights lookup for the query-string CID.
            if (!this.DelRight())
                this.Button4.Style.Add("display", "none");
            if (!this.UpdRight())
            {
                but_RUpdEntrance.Style.Add("display", "none");
                return;
            }
               
        }
        else if (type=="ExaApp")
        {
            // These three actions all show the leader approval text; any other ExaApp action loads
            // nothing.
            if (action=="ExaAppE"||action=="TransactS"||action=="TransactE")
            {
                this.showExaAppInfo();
                
                if (!this.UpdRight())
                {
                    but_EUpdEntrance.Style.Add("display", "none");
                    return;
                }
                    
            }
        }
        else if(type=="Transact")
        {
            // A Transact request with any other action leaves the form empty.
            if (action=="TransactE")
            {
                this.showTransactInfo();
                if (!this.UpdRight())
                    this.but_TUpdEntrance.Style.Add("display", "none");
            }
        }
    }

    /// <summary>
    /// Picks the root CID from a system parameter for "ts" or "tb"; any other type leaves cid at 0.
    /// It then searches the subject from 1900-1-1 through today and expands the hits into full
    /// catalog rows through CatInfo.
    /// </summary>
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)] //获取历史投诉记录信息
    public System.Data.DataView SearchCat(string type, string subject)
    {

        GetQuatatix_Sys gs = new GetQuatatix_Sys();
        long cid = 0;
        if (type=="ts")
        {
            cid = Convert.ToInt64(gs.GetSysPara("mireMexTWInfoEid"));
        }
        else if(type=="tb")
        {
            cid = Convert.ToInt64(gs.GetSysPara("mireMexTWInfoCid"));
        }


        SearchValue sv = default(SearchValue);
        sv.CateGory = false;
        sv.CID = cid;
        sv.OrderBy = "";
        sv.Entry = true;
        sv.OnlyArchive = false;
        sv.OnlyNOArchive = false;
        sv.OtherField = false;
        sv.FullText = false;
        sv.SearKey = subject;
        sv.T1 = "1900-1-1";
        // ToShortDateString follows the server's current culture, so the format of the upper bound
        // depends on it.
        sv.T2 = DateTime.Now.ToShortDateString();
        Search_Super ssr = new Search_Super();
        System.Data.DataTable dt = ssr.SuperSearch(sv.CID, sv.SearKey, sv.OnlyArchive, sv.OnlyNOArchive, sv.OtherField, sv.CateGory, sv.Entry, sv.FullText, sv.T1, sv.T2, "", -888);

        return new DataView(this.CatInfo(dt), "", "", DataViewRowState.CurrentRows);
    }

    /// <summary>
    /// Joins the ID column into a comma list before fetching catalogs; for example, rows with IDs
    /// 5, 9 and 12 give "5,9,12", and an empty table gives an empty string.
    /// </summary>
    private System.Data.DataTable CatInfo(System.Data.DataTable dt)
    {
        string allCIDs = string.Empty;
        for (int i = 0; i < dt.Rows.Count; i++)
        {
            if (i == 0)
            {
                allCIDs +=Convert.ToString(dt.Rows[i]["ID"]);
            }
            else
            {
                allCIDs = allCIDs + "," + Convert.ToString(dt.Rows[i]["ID"]);
            }

        }
        ZaltaTro.ClTo_G.Cls_GetCatalogFromCID cfc = new ZaltaTro.ClTo_G.Cls_GetCatalogFromCID();
        this.cnn = uc.GetSqlDBconn();
        cfc.CIDs = allCIDs;
        cfc.OperationUid = uc.UserUID;
        cfc.Password = uc.UserPsw;
        // The connection is passed by ref and closed here once the catalog table has been
        // returned.
        System.Data.DataTable dt1 = cfc.GetCatalogFromCID(ref cnn);
        cnn.Close();
        return dt1;
    }

    /// <summary>
    /// Returns five comma-joined values read from the first catalog row, and throws if there is no
    /// row. For "tb" the fifth value is the difference in calendar years only, so a FileDate in
    /// December of last year gives 1. For "ts" the fifth value is empty, and any other type returns
    /// an empty string.
    /// </summary>
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public string GetCatInfo(string type, long CID)
    {
        CatalogBase cb = new CatalogBase();
        DataTable cat = cb.GetCatalog(CID);
        string catAttr = string.Empty;
        if (type == "ts")
        {
            catAttr += Convert.ToString(cat.Rows[0]["Subject"]);
            catAttr += "," + Convert.ToString(cat.Rows[0]["ZTC"]);
            catAttr += "," + Convert.ToString(cat.Rows[0]["台商姓名"]);
            catAttr += "," + Convert.ToString(cat.Rows[0]["FLH"]);
            catAttr += "," + string.Empty;
        }
        else if (type == "tb")
        {
            catAttr += Convert.ToString(cat.Rows[0]["Subject"]);
            catAttr += "," + Convert.ToString(cat.Rows[0]["现住址"]);
            catAttr += "," + Convert.ToString(cat.Rows[0]["Emergency"]);
            catAttr += "," + Convert.ToString(cat.Rows[0]["FLH"]);
            int year;
            year = DateTime.Now.Year - Convert.ToDateTime(cat.Rows[0]["FileDate"]).Year;
            catAttr += "," + Convert.ToString(year);
        }
        return catAttr;

    }

    protected void Register(object sender,System.EventArgs e)
    {
        //从主页面传递过来新建的父文件夹的ID
        long tpID = Convert.ToInt64(Request.QueryString["CID"]);
        // A missing CID also lands here, because Convert.ToInt64 of a null string returns 0; the
        // parent folder then comes from a system parameter.
        if (tpID == 0)
        {
            GetQuatatix_Sys gs = new GetQuatatix_Sys();
            tpID = Convert.ToInt64(gs.GetSysPara(uc.SerSVName, uc.SerDBName, "mireMexTWInfoTid"));
        }
        AddFile af = new AddFile();
        af.Catalog.Subject = Request["txt_subject"];
        af.Catalog.GeogID = Request["txt_GeogID"];
        af.Catalog.Author = Request["txt_author"];
        af.Catalog.FLH = Request["txt_FLH"];
        af.Catalog.ZTC = Request["txt_ZTC"];
        af.Catalog.FileDate = Request["txt_fileDate"];
        af.Catalog.Kind = 0;
        af.Catalog.ToFolderID = tpID;
        af.Catalog.Suffix = ".HTM";
        af.Catalog.Operation = "新建";
        af.Catalog.OperationUid = uc.UserUID;
        af.Catalog.Password = uc.UserPsw;

        // Every later write depends on this new CID. Daybook stores the cause text and records its
        // daybook ID under "案件来由", and the status starts at the approval stage.
        long CID = af.Add_Catalog();//新建案件后，获取案件CID
        Otherfield(CID, "所属地区", "1",Request.Form["sel_area"]);
        Otherfield(CID, "台商或台胞","1",Request.Form["radio_TSorTB"]);
        Otherfield(CID, "案件来源","1",Request.Form["sel_caseSource"]);
        Otherfield(CID, "案件种类","1",Request.Form["sel_caseKind"]);
        Otherfield(CID, "案件性质","1",Request.Form["sel_caseProperty"]);
        this.Daybook(CID, "案件来由", Request["ta_caseCause"]);
        Otherfield(CID, "处理情况", "1", "审批中...");

        // Passes the new CID to the client-side registerFinish so the page can move on to the next
        // stage.
        this.Page.ClientScript.RegisterStartupScript(this.GetType(), "RegisterTS", "<script>registerFinish(" + CID + ");</script>");
        
    }

    /// <summary>
    /// "案件来由" holds the daybook ID written by Daybook, and that ID is used to load the stored text
    /// into the textarea.
    /// </summary>
    private void showRegisterInfo()
    {
        long CID = Convert.ToInt64(Request.QueryString["CID"]);
        CatalogBase cb = new CatalogBase();
        DataTable cat = cb.GetCatalog(CID);
        txt_subject.Value = Convert.ToString(cat.Rows[0]["Subject"]);
        txt_GeogID.Value = Convert.ToString(cat.Rows[0]["GeogID"]);
        txt_author.Value = Convert.ToString(cat.Rows[0]["Author"]);
        txt_FLH.Value = Convert.ToString(cat.Rows[0]["FLH"]);
        txt_ZTC.Value = Convert.ToString(cat.Rows[0]["ZTC"]);
        // Convert.ToDateTime throws if FileDate is DBNull.
        txt_fileDate.Value = Convert.ToDateTime(cat.Rows[0]["FileDate"]).ToString("yyyy-MM-dd");
        this.area = Convert.ToString(cat.Rows[0]["所属地区"]);
        this.TSorTB = Convert.ToString(cat.Rows[0]["台商或台胞"]);
        this.caseSource = Convert.ToString(cat.Rows[0]["案件来源"]);
        this.caseKind = Convert.ToString(cat.Rows[0]["案件种类"]);
        this.caseProperty = Convert.ToString(cat.Rows[0]["案件性质"]);
        int dbid = Convert.ToInt32(cat.Rows[0]["案件来由"]);
        ta_caseCause.Value = this.getDaybookFile(CID, dbid);
    }

    /// <summary>
    /// Reads the current row first, for the MjID it keeps and the daybook ID of the cause text.
    /// Emergency is always reset to "普通".
    /// </summary>
    protected void RUpd(object sender,System.EventArgs e)
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_U.Cls_UpdateCatalog  cfc  = new ZaltaTro.ClTo_U.Cls_UpdateCatalog();
        long CID = Convert.ToInt64(Request.QueryString["CID"]);
        CatalogBase cb = new CatalogBase();
        DataTable cat = cb.GetCatalog(CID);
        cfc.Subject = Request["txt_subject"];
        cfc.GeogID = Request["txt_GeogID"];
        cfc.Author = Request["txt_author"];
        cfc.FLH = Request["txt_FLH"];
        cfc.ZTC = Request["txt_ZTC"];
        cfc.FileDate = Request["txt_fileDate"];
        cfc.CID = CID;
        cfc.Emergency = "普通";
        cfc.MjID = Convert.ToInt16(cat.Rows[0]["MjID"]);
        cfc.OperationUid = uc.UserUID;
        cfc.Password = uc.UserPsw;
        cfc.UpdateCatalog(ref cnn);
        cnn.Close();
        Otherfield(CID, "所属地区", "1", Request.Form["sel_area"]);
        Otherfield(CID, "台商或台胞","1",Request.Form["radio_TSorTB"]);
        Otherfield(CID, "案件来源","1",Request.Form["sel_caseSource"]);
        Otherfield(CID, "案件种类", "1", Request.Form["sel_caseKind"]);
        Otherfield(CID, "案件性质","1",Request.Form["sel_caseProperty"]);
        long DBID = Convert.ToInt64(cat.Rows[0]["案件来由"]);
        string newContent = Request["ta_caseCause"];
        // Rewrites the existing daybook file instead of adding one, so the ID stored in "案件来由"
        // stays valid.
        this.updDaybookFile(DBID,newContent);
        // Reloads from the database so the form shows what was saved.
        this.showRegisterInfo();

        this.Page.ClientScript.RegisterStartupScript(this.GetType(), "UpdRInfo", "<script>RupdFinish();</script>");
    }

    /// <summary>
    /// Each call adds a new daybook, so a second submit creates another entry and points "领导办理批示"
    /// at the newer ID.
    /// </summary>
    protected void ExaApp(object sender,System.EventArgs e)
    {
        long CID = Convert.ToInt64(Request.QueryString["CID"]);
        Daybook(CID, "领导办理批示", Request["ta_leaderBPS"]);
        Otherfield(CID, "处理情况", "1", "办理中...");
        this.Page.ClientScript.RegisterStartupScript(this.GetType(), "ExaAppTS",
            "<script>ExaAppFinish(" + CID + ");</script>");

    }

    private void showExaAppInfo()
    {
        long CID = Convert.ToInt64(Request.QueryString["CID"]);
        CatalogBase cb = new CatalogBase();
        DataTable cat = cb.GetCatalog(CID);
        this.TSorTB = Convert.ToString(cat.Rows[0]["台商或台胞"]);
        int dbid = Convert.ToInt32(cat.Rows[0]["领导办理批示"]);
        ta_leaderBPS.Value = this.getDaybookFile(CID, dbid);

    }

    protected void EUpd(object sender, System.EventArgs e)
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_U.Cls_UpdateCatalog cfc = new ZaltaTro.ClTo_U.Cls_UpdateCatalog();
        long CID = Convert.ToInt64(Request.QueryString["CID"]);
        CatalogBase cb = new CatalogBase();
        DataTable cat = cb.GetCatalog(CID);
     
        // Only the leader approval text changes; the catalog fields and the status are left as
        // they are.
        long DBID = Convert.ToInt64(cat.Rows[0]["领导办理批示"]);
        string newContent = Request["ta_leaderBPS"];
        this.updDaybookFile(DBID, newContent);
        this.showExaAppInfo();

        this.Page.ClientScript.RegisterStartupScript(this.GetType(), "UpdEInfo", "<script>EupdFinish();</script>");
    }

    /// <summary>
    /// Adds three new daybooks and saves the closing choice. A closing date is kept only when the
    /// radio value equals "已结案"; otherwise it is saved as an empty string.
    /// </summary>
    protected void Transact(object sender,System.EventArgs e)
    {
        long CID = Convert.ToInt64(Request.QueryString["CID"]);
        Daybook(CID, "处理过程", Request["ta_transactProcess"]);
        Daybook(CID, "处理结果", Request["ta_transactResult"]);
        Daybook(CID, "领导结案批示", Request["ta_leaderJPS"]);
        Otherfield(CID, "是否结案", "1", Request.Form["radio_caseClose"]);
        if (Request.Form["radio_caseClose"] == "已结案")
        {
            Otherfield(CID, "结案日期", "1", Request["txt_caseCloseDate"]);
        }
        else
        {
            Otherfield(CID, "结案日期", "1", "");
        }
        // The status is set to done whether or not the case was marked closed.
        Otherfield(CID, "处理情况", "1", "办理完毕");
        this.Page.ClientScript.RegisterStartupScript(this.GetType(), "ExaAppTS",
            "<script>TransactFinish(" + CID + ");</script>");
    }

    private void showTransactInfo()
    {
        long CID = Convert.ToInt64(Request.QueryString["CID"]);
        CatalogBase cb = new CatalogBase();
        DataTable cat = cb.GetCatalog(CID);
        this.caseClose = Convert.ToString(cat.Rows[0]["是否结案"]);
        // Convert.ToString turns DBNull into an empty string, so both null and empty dates leave
        // the textbox blank instead of throwing.
        if (Convert.ToString(cat.Rows[0]["结案日期"])!=string.Empty)
            txt_caseCloseDate.Value = Convert.ToDateTime(cat.Rows[0]["结案日期"]).ToShortDateString();
        else
            txt_caseCloseDate.Value = string.Empty;
        // These IDs were written by Daybook, so each column must hold a number or Convert.ToInt32
        // throws.
        int dbid1 = Convert.ToInt32(cat.Rows[0]["处理过程"]);
        int dbid2 = Convert.ToInt32(cat.Rows[0]["处理结果"]);
        int dbid3 = Convert.ToInt32(cat.Rows[0]["领导结案批示"]);
        ta_transactProcess.Value = this.getDaybookFile(CID, dbid1);
        ta_transactResult.Value = this.getDaybookFile(CID, dbid2);
        ta_leaderJPS.Value = this.getDaybookFile(CID, dbid3);
    }

    /// <summary>
    /// Follows the same closing-date rule as Transact, but it overwrites the three existing daybook
    /// files and does not touch "处理情况".
    /// </summary>
    protected void TUpd(object sender, System.EventArgs e)
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_U.Cls_UpdateCatalog cfc = new ZaltaTro.ClTo_U.Cls_UpdateCatalog();
        long CID = Convert.ToInt64(Request.QueryString["CID"]);
        CatalogBase cb = new CatalogBase();
        DataTable cat = cb.GetCatalog(CID);
        Otherfield(CID, "是否结案", "1", Request.Form["radio_caseClose"]);
        if (Request.Form["radio_caseClose"] == "已结案")
        {
            Otherfield(CID, "结案日期", "1", Request["txt_caseCloseDate"]);
        }
        else
        {
            Otherfield(CID, "结案日期", "1", "");
        }
        long DBID = Convert.ToInt64(cat.Rows[0]["处理过程"]);
        string newContent = Request["ta_transactProcess"];
        this.updDaybookFile(DBID, newContent);
        long DBID1 = Convert.ToInt64(cat.Rows[0]["处理结果"]);
        string newContent1 = Request["ta_transactResult"];
        this.updDaybookFile(DBID1, newContent1);
        long DBID2 = Convert.ToInt64(cat.Rows[0]["领导结案批示"]);
        string newContent2 = Request["ta_leaderJPS"];
        this.updDaybookFile(DBID2, newContent2);
        this.showTransactInfo();

        this.Page.ClientScript.RegisterStartupScript(this.GetType(), "UpdRInfo", "<script>TupdFinish();</script>");
    }

    /// <summary>
    /// Deletes the catalog for the query-string CID and then calls the client-side delFinish.
    /// </summary>
    protected void Del(object sender,System.EventArgs e)
    {
        long CID = Convert.ToInt64(Request.QueryString["CID"]);
        DrEdit de = new DrEdit();
        de.DrDelCatalog(CID);
        this.Page.ClientScript.RegisterStartupScript(this.GetType(), "DelTS", "<script>delFinish();</script>");
    }

    //保存其他字段
    private void Otherfield(long ID, string Name, string OfType, string Value)
    {
        // Every caller passes OfType "1", and SubItems is always "0"; each call opens and closes
        // its own connection.
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_U.Cls_UpdateOtherField uof = new ZaltaTro.ClTo_U.Cls_UpdateOtherField();
        uof.CID = ID;
        uof.OperationUid = uc.UserUID;
        uof.Password = uc.UserPsw;
        uof.Name = Name;
        uof.OfType = OfType;
        uof.SubItems = "0";
        uof.Value = Value;
        uof.UpdateOtherField(ref cnn);
        cnn.Close();
    }
    //保存日志
    private void Daybook(long CID, string Name,string content)
    {
        // Creates a daybook entry marked "批注" with the current time and takes its ID from the
        // first returned row, or 0 if there is none. The text is encoded as GB2312 and stored as
        // an .html file in DaybookFiles under that ID. A null content makes GetBytes throw
        // ArgumentNullException, and characters outside GB2312 are replaced.
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_A.Cls_AddDayBook add = new ZaltaTro.ClTo_A.Cls_AddDayBook();
        add.CID = CID;
        add.Address = "";
        add.Description = "";
        add.Author = uc.UserCName;
        add.Process = "批注";
        add.Time = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
        add.OperationUid = uc.UserUID;
        add.Password = uc.UserPsw;
        System.Data.DataTable dt = add.AddDayBook(ref cnn);
        long DBID = 0;
        if (dt != null && dt.Rows.Count > 0)
        {
            DBID = Convert.ToInt64(dt.Rows[0]["ID"]);
        }
        byte[] fileBytes = System.Text.Encoding.GetEncoding("GB2312").GetBytes(content);
        ZaltaTro.ClToMod.rsToBin(ref fileBytes, DBID, uc.UserUID, ".html", "DaybookFiles", cnn, "", 0);
        cnn.Close();
        // Runs after cnn.Close() because Otherfield replaces cnn; this links the text name to the
        // new daybook ID.
        Otherfield(CID, Name, "1", Convert.ToString(DBID));
    }

    //获取日志记录的文件
    private string getDaybookFile(long CID, int DBID)
    {

        // Throws if the lookup returns no row, for example when a stored ID is 0.
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetDayBookFile gf = new ZaltaTro.ClTo_G.Cls_GetDayBookFile();
        gf.CID = CID;
        gf.DayBookID = DBID;
        gf.OperationUid = uc.UserUID;
        gf.Password = uc.UserPsw;
        System.Data.DataTable dt= gf.GetDayBookFile(ref cnn);
        cnn.Close();
        return GetContent(dt.Rows[0]["Content"]);
    }

    //修改日志记录文件的内容
    private void updDaybookFile(long DBID, string content)
    {
        // Uses the same encoding and storage call as Daybook but keeps the existing ID, so no new
        // daybook entry is created.
        cnn = uc.GetSqlDBconn();
        byte[] fileBytes = System.Text.Encoding.GetEncoding("GB2312").GetBytes(content);
        ZaltaTro.ClToMod.rsToBin(ref fileBytes, DBID, uc.UserUID, ".html", "DaybookFiles", cnn, "", 0);
        cnn.Close();
    }

    /// <summary>
    /// DBNull, null and zero-length input all give an empty string. Anything else must be a byte
    /// array, which is decoded as GB2312 to match the writers, or the cast throws
    /// InvalidCastException.
    /// </summary>
    public static string GetContent(object byteContent)
    {
        if (Convert.IsDBNull(byteContent))
            return string.Empty;
        if (byteContent == null)
            return string.Empty;
        else if (((byte[])byteContent).Length == 0)
            return string.Empty;
        return System.Text.Encoding.GetEncoding("GB2312").GetString((byte[])byteContent);
    }

    /// <summary>
    /// Nothing in this class calls it. Each rights check parses CID with Convert.ToInt32, so a CID
    /// above the Int32 range throws OverflowException, although the other methods read CID as
    /// Int64.
    /// </summary>
    public bool AddRight()
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight gr = new ZaltaTro.ClTo_G.Cls_GetRight();
        gr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        gr.GetRight(ref cnn);          //获取目录的权限
        cnn.Close();
        return gr.CanNewFile;
       
    }
    /// <summary>
    /// Controls whether Page_Load keeps the delete button visible on the Register stage.
    /// </summary>
    public bool DelRight()
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight gr = new ZaltaTro.ClTo_G.Cls_GetRight();
        gr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        gr.GetRight(ref cnn);          //获取目录的权限
        cnn.Close();
        return gr.CanDelFile;
    }
    /// <summary>
    /// Controls whether the update entry buttons stay visible on all three stages.
    /// </summary>
    public bool UpdRight()
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight gr = new ZaltaTro.ClTo_G.Cls_GetRight();
        gr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        gr.GetRight(ref cnn);          //获取目录的权限
        cnn.Close();
        return gr.CanWrite;
    }
  
}
