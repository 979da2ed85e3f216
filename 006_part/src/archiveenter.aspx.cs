/*
 * Lets a user enter and edit a list of file records under one catalog entry. The rows live in an
 * in-memory DataTable kept in Session["_dtT"], so every postback and Ajax call reloads it, changes
 * it and stores it back. On first load the page reads its parameters and connection (initPara),
 * fills header labels from the parent category, caches lookup tables for the drop-down lists,
 * builds the rows (empty in "addfile" mode, otherwise copied from existing child records) and
 * binds them to the grid. Later requests add, delete, page or edit rows. Submit1 inserts rows
 * marked Action 1, updates rows marked Action 0, deletes queued removed records and makes the
 * opener window resubmit.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using Ajax;
public partial class File_ArchiveEnter : System.Web.UI.Page
{

    /// <summary>
    /// The header labels below are filled by ArcCateGoryInfo from the first row of the cached
    /// parent category table.
    /// </summary>
    protected Label lb_arCNo;

    protected Label lb_arNO;

    protected Label lb_allTno;

    protected Label lb_subject;

    protected Label lb_classno;

    protected Label lb_subjectKey;

    protected Label lb_GeogID;

    /// <summary>
    /// Header table; in "addfile" mode ArcCateGoryInfo rewrites its first row and removes its
    /// second and third rows.
    /// </summary>
    protected System.Web.UI.HtmlControls.HtmlTable ftb;

    protected System.Web.UI.WebControls.Label FileTitle;

    /// <summary>
    /// Checkbox whose state Page_Load copies into ViewState["chk"] on every postback; when it is
    /// checked, Button2 copies the previous row's values into each new row.
    /// </summary>
    protected System.Web.UI.HtmlControls.HtmlInputCheckBox C1;

    protected System.Web.UI.HtmlControls.HtmlInputButton Button2;

    /// <summary>
    /// Grid of file rows; its DataKeys hold each row's ID, which saveEnter and
    /// DataGrid1_DeleteCommand use to find the matching DataTable row.
    /// </summary>
    protected System.Web.UI.WebControls.DataGrid DataGrid1;

    protected System.Web.UI.WebControls.Label PageCount;

    protected System.Web.UI.WebControls.Label CurrentPage;

    protected System.Web.UI.WebControls.LinkButton firstpage;

    protected System.Web.UI.WebControls.LinkButton prevpage;

    protected System.Web.UI.WebControls.LinkButton nextpage;

    protected System.Web.UI.WebControls.LinkButton lastpage;

    protected System.Web.UI.WebControls.TextBox PageNo;

    protected System.Web.UI.WebControls.ImageButton goPage;

    protected System.Web.UI.HtmlControls.HtmlInputSubmit Submit1;

    protected System.Web.UI.HtmlControls.HtmlForm archivefileList;

    protected System.Web.UI.WebControls.Button Button1;

    /// <summary>
    /// SVn and DBn come from ClsPub; UrlSV and UrlDB come from the query string and choose the
    /// connection used for every query on this page.
    /// </summary>
    protected string SVn;

    protected string DBn;

    protected string UrlSV;
    protected string UrlDB;
    /// <summary>
    /// uid is the operating user; cid is the catalog entry whose children are listed and which
    /// receives new files; pid is passed to the other-field reference calls and to the
    /// deleted-entry query in Submit1.
    /// </summary>
    protected int uid;
    protected int cid;
    protected int pid;
    protected DataTable _dtini;
    /// <summary>
    /// Scratch table reused by several methods, so its contents depend on which method ran last.
    /// </summary>
    protected DataTable dt;
    protected DataTable _dtT;
    protected DataTable dtMj;
    protected DataTable dtHj;
    protected string psw;
    /// <summary>
    /// Query-string mode; the value "addfile" starts with an empty list and changes headers,
    /// columns and the defaults for new rows.
    /// </summary>
    protected string xtype;
    /// <summary>
    /// Read from the query string only when the first row is added in "addfile" mode; the new row's
    /// PieceNum becomes this value plus one.
    /// </summary>
    protected int maxTier;
    /// <summary>
    /// Fetched again by initPara on each request, because instance fields do not survive between
    /// requests.
    /// </summary>
    protected System.Data.SqlClient.SqlConnection tempDBcon;
    protected ClsPub clpub;
    protected GARRAVEXLibrary.GARRAVEX_File dbcf;
    /// <summary>
    /// IDs of rows deleted from the grid, kept in Session["ArrL"] across postbacks.
    /// </summary>
    protected ArrayList arrL;


    private void Page_Init(object sender, System.EventArgs e)
    {
    }

    /// <summary>
    /// Page_Load runs before postback click handlers, so the ViewState["chk"] value it records is
    /// already set when Button2_ServerClick reads it.
    /// </summary>
    private void Page_Load(object sender, System.EventArgs e)

    {
        // Registers the page so client script can call the [AjaxMethod] blur_saveEnter.
        Utility.RegisterTypeForAjax(typeof(File_ArchiveEnter));
        if (!IsPostBack)
        {
            // Clears Session keys left by an earlier visit so the new list is built from fresh
            // database data, and marks the response uncacheable so the browser fetches the list
            // again.
            clearSeverCache();
            clearClientCache();
            Data_Bind();
        }
        else
        {
            ViewState["chk"] = C1.Checked;
        }


    }

    /// <summary>
    /// InitializeComponent wires the event handlers, including Load, so it must run before
    /// base.OnInit raises the later page events.
    /// </summary>
    protected override void OnInit(EventArgs e)
    {
        //
        // CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        //
        InitializeComponent();
        base.OnInit(e);
    }

    /// <summary>
    /// Sets the response as already expired and adds no-cache headers, so the browser reloads the
    /// page instead of showing an old copy of the list.
    /// </summary>
    private void clearClientCache()
    {
        Response.Buffer = true;
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1);
        Response.Expires = 0;
        Response.CacheControl = "No-Cache";
        Response.AddHeader("Pragma", "No-Cache");
    }

    private void DGControl_Init(object sender, System.EventArgs e)

    {
    }


    //从链接中获得参数
    private void initPara()
    {
        SVn = ClsPub.SV;
        DBn = ClsPub.DB;
        UrlSV = Request.QueryString["SV"];
        UrlDB = Request.QueryString["DB"];
        xtype = Request.QueryString["XTYPE"];
        cid = int.Parse(Request.QueryString["CID"]);
        pid = int.Parse(Request.QueryString["PID"]);
        uid = ClsPub.OperationUid;
        psw = ClsPub.Password;
        clpub = new ClsPub();
        tempDBcon = clpub.Getcn(UrlSV, UrlDB);

    }

    // 该属性将在翻页时，设置页数
    public int Current_Page
    {
        get
        {
            return ViewState["currentpage"] == null ? 0 : (int)ViewState["currentpage"];
        }
        set
        {
            ViewState["currentpage"] = value;
        }
    }

    /// <summary>
    /// Order matters: initPara supplies the connection, and ArcCateGoryInfo caches
    /// Session["dtArc"], which Button2 later uses for defaults. MJInfo must run before the grid
    /// binds, because the list builders called from the grid templates read its Session tables.
    /// showPaginfo runs after binding, so it reports the page count from that binding.
    /// </summary>
    protected void Data_Bind()
    {

        initPara();
        ArcCateGoryInfo();
        MJInfo();
        firstDGBind();
        showPaginfo();
    }

    //获得密集、后缀等信息
    protected void MJInfo()
    {
        dt = clpub.getMj(tempDBcon);
        Session["dtMj"] = dt;
        dt = clpub.getHj(tempDBcon);
        Session["dtHj"] = dt;
        dt = ZaltaTro.ClToMod.ConnectToTable("filetemplates", tempDBcon);
        Session["dtSuffix"] = dt;
    }

    protected void firstDGBind()
    {
        // ID is the primary key, so Rows.Find and Rows.Contains can look rows up by it.
        // Tier_Sequence auto-increments from 1.
        _dtT = new DataTable();
        DataColumn[] d = new DataColumn[1];
        _dtT.Columns.Add(new DataColumn("ID", System.Type.GetType("System.Int32")));
        _dtT.Columns.Add(new DataColumn("Tier_Sequence", System.Type.GetType("System.Int32")));
        _dtT.Columns.Add(new DataColumn("PieceNum", System.Type.GetType("System.Int32")));
        _dtT.Columns.Add(new DataColumn("Subject", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("FileDate", System.Type.GetType("System.DateTime")));
        _dtT.Columns.Add(new DataColumn("FileNo", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("Tag", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("Author", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("Description", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("Action", System.Type.GetType("System.Int16")));
        _dtT.Columns.Add(new DataColumn("Pages", System.Type.GetType("System.Int32")));
        _dtT.Columns.Add(new DataColumn("PageNo", System.Type.GetType("System.Int32")));
        _dtT.Columns.Add(new DataColumn("MJID", System.Type.GetType("System.Int16")));
        _dtT.Columns.Add(new DataColumn("MJ", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("Quantity", System.Type.GetType("System.Int32")));
        _dtT.Columns.Add(new DataColumn("BGQX", System.Type.GetType("System.Int16")));
        _dtT.Columns.Add(new DataColumn("CBGQX", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("ArchiveNo", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("Emergency", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("FLH", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("GeogID", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("Kind", System.Type.GetType("System.Int16")));
        _dtT.Columns.Add(new DataColumn("Mode", System.Type.GetType("System.Int16")));
        _dtT.Columns.Add(new DataColumn("QZH", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("Rela", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("ZTC", System.Type.GetType("System.String")));
        _dtT.Columns.Add(new DataColumn("Suffix", System.Type.GetType("System.String")));

        d[0] = _dtT.Columns["ID"];
        _dtT.Columns["ID"].AutoIncrement = true;
        _dtT.Columns["ID"].AutoIncrementStep = 1;
        _dtT.Columns["Tier_Sequence"].AutoIncrement = true;
        _dtT.Columns["Tier_Sequence"].AutoIncrementStep = 1;
        _dtT.Columns["Tier_Sequence"].AutoIncrementSeed = 1;

        // New rows start with PageNo, Pages and PieceNum set to 1 unless a handler overrides them.
        _dtT.Columns["PageNo"].DefaultValue = 1;
        _dtT.Columns["Pages"].DefaultValue = 1;
        _dtT.Columns["PieceNum"].DefaultValue = 1;


        _dtT.PrimaryKey = d;
        int pageNo = 0;
        int pages = 0;
        ZaltaTro.ClToMod.Cls_ProName pn = new ZaltaTro.ClToMod.Cls_ProName();

        // Loads the catalog row for cid. When a table comes back, its first row is read directly,
        // so it must hold at least one row. pn is loaded with that row's Kind and ID, or with
        // zeros and mode 2 when there is no table.
        ZaltaTro.ClTo_G.Cls_GetCatalog GetCatalog1 = new ZaltaTro.ClTo_G.Cls_GetCatalog();
        GetCatalog1.CID = cid;
        _dtini = GetCatalog1.GetCatalog(ref tempDBcon);
        if (_dtini != null)
        {
            pn.reshName(Convert.ToInt16(_dtini.Rows[0]["Kind"]), Convert.ToInt32(_dtini.Rows[0]["ID"]), tempDBcon, 1);
        }
        else
        {
            pn.reshName(0, 0, tempDBcon, 2);
        }
        // Grid header texts are looked up from pn by field name rather than fixed in markup.
        DataGrid1.Columns[1].HeaderText = pn.GetTName("Subject", 2);
        DataGrid1.Columns[3].HeaderText = pn.GetTName("FileDate", 2);
        DataGrid1.Columns[4].HeaderText = pn.GetTName("Tag", 2);
        DataGrid1.Columns[5].HeaderText = pn.GetTName("Author", 2);
        DataGrid1.Columns[6].HeaderText = pn.GetTName("Pages", 2);
        DataGrid1.Columns[8].HeaderText = pn.GetTName("MJ", 2);

        // In "addfile" mode no existing rows are loaded and the list starts empty.
        if (xtype == "addfile")
        {
            DataGrid1.Columns[0].HeaderText = "顺序";
            FileTitle.Text = "文件清单";
        }
        else
        {
            // Existing child records of cid, copied in Tier_Sequence order.
            dt = clpub.getCategory(tempDBcon, uid, psw, cid, 0);
            DataRow[] drdt = dt.Select("", "Tier_Sequence", DataViewRowState.CurrentRows);
            // PieceNum is renumbered 1, 2, 3 in sequence order, whatever is stored in the
            // database.
            int i = 1;
            foreach (DataRow dr in drdt)
            {
                DataRow drnew = _dtT.NewRow();
                drnew["ID"] = dr["ID"];
                drnew["Tier_Sequence"] = dr["Tier_Sequence"];
                drnew["PieceNum"] = i;
                drnew["Subject"] = FormatValue(dr["Subject"], 0);
                drnew["FileDate"] = dr["FileDate"];
                drnew["Author"] = FormatValue(dr["Author"], 0);
                drnew["Description"] = FormatValue(dr["Description"], 0);
                drnew["Tag"] = FormatValue(dr["Tag"], 0);
                // Action 0 marks rows that already exist in the database, so Submit1 updates them
                // instead of inserting them.
                drnew["Action"] = 0;
                drnew["Quantity"] = dr["Quantity"];
                drnew["Pages"] = Convert.ToInt32(FormatValue(dr["Pages"], 1));
                // Builds a running start page from the previous row. Example: the first row
                // (Tier_Sequence 1) gets PageNo 1 with Pages 3, so the next gets 1+3=4; with Pages
                // 2, the third gets 4+2=6. If the first row's Tier_Sequence is above 1, both
                // counters are still 0 and it gets 0.
                drnew["PageNo"] = (Convert.ToInt32(dr["Tier_Sequence"]) <= 1) ? 1 : pages + pageNo;
                drnew["BGQX"] = FormatValue(dr["BGQX"], 1);
                drnew["CBGQX"] = dr["CBGQX"];
                drnew["MJID"] = FormatValue(dr["MJID"], 1);
                drnew["Emergency"] = dr["Emergency"];
                drnew["FLH"] = dr["FLH"];
                drnew["GeogID"] = dr["GeogID"];
                drnew["Kind"] = FormatValue(dr["Kind"], 1);
                drnew["Mode"] = FormatValue(dr["Mode"], 1);
                drnew["QZH"] = dr["QZH"];
                drnew["Rela"] = dr["Rela"];
                drnew["MJ"] = dr["MJ"];
                drnew["ZTC"] = dr["ZTC"];
                drnew["ArchiveNo"] = dr["ArchiveNo"];
                drnew["Suffix"] = dr["Suffix"];
                pageNo = Convert.ToInt32(drnew["PageNo"]);
                pages = Convert.ToInt32(drnew["Pages"]);
                // Adds the copied values as a new row; drnew itself is never attached to the
                // table.
                _dtT.Rows.Add(drnew.ItemArray);
                i++;
            }
        }

        DataView dv = new DataView(_dtT, "", "", DataViewRowState.CurrentRows);
        // Total row count, from which the grid derives PageCount for the paging controls.
        DataGrid1.VirtualItemCount = dv.Count;
        // In "addfile" mode column 10 is dropped; otherwise column 9 is removed twice, which drops
        // the original columns 9 and 10. DGBind repeats the same removal on every rebind.
        if (xtype == "addfile")
        {
            DataGrid1.Columns.RemoveAt(10);
        }
        else
        {
            DataGrid1.Columns.RemoveAt(9);
            DataGrid1.Columns.RemoveAt(9);
        }
        // The first bind passes the whole view; later binds in DGBind pass only one page from
        // GetRowsByFilter.
        DataGrid1.DataSource = dv;
        DataGrid1.DataBind();
        // Stored so later postbacks and Ajax calls work on these same rows.
        Session["_dtT"] = _dtT;
    }

    /// <summary>
    /// Maps DBNull to "" for type 0 and to 0 for type 1; any other value is returned unchanged.
    /// Example: FormatValue(DBNull, 1) gives 0, so the Convert.ToInt16 calls in Submit1 succeed on
    /// empty cells. DBNull with any other type yields a plain new object.
    /// </summary>
    protected object FormatValue(object oStr, byte type)
    {
        object oRStr = new object();
        if (Convert.IsDBNull(oStr))
        {
            if (type == 0)
            {
                string sTempStr = "";
                oStr = "";
                sTempStr = ((string)oStr).Replace("\"", "&#34;");
                sTempStr = ((string)oStr).Replace("'", "&#39;");
                oRStr = sTempStr;
            }
            else if (type == 1)
            {
                oRStr = 0;
            }

        }
        else
        {
            oRStr = oStr;
        }
        return oRStr;
    }

    /// <summary>
    /// Rebinds on postback. _dtT is normally null at the start of a request, so it is reloaded from
    /// Session, which must still hold the table.
    /// </summary>
    protected void DGBind()
    {
        initPara();
        if (_dtT == null)
        {
            _dtT = (DataTable)Session["_dtT"];
        }
        ArcCateGoryInfo();
        if (xtype == "addfile")
        {
            DataGrid1.Columns.RemoveAt(10);
        }
        else
        {
            DataGrid1.Columns.RemoveAt(9);
            DataGrid1.Columns.RemoveAt(9);
        }

        DataGrid1.VirtualItemCount = _dtT.Rows.Count;
        DataGrid1.DataSource = GetRowsByFilter(_dtT); //数据来源(数据集ds1)
        DataGrid1.DataBind();

        showPaginfo();
    }
    /// <summary>
    /// Copies the rows of the current page into a new table. Example: PageSize 10 and Current_Page
    /// 2 select positions 20 to 29; with 25 rows the end is clipped to 25, giving 20 to 24. Clone
    /// copies only the schema, and ImportRow copies each row's values.
    /// </summary>
    private ICollection GetRowsByFilter(DataTable dt)
    {
        DataTable _dt = new DataTable();
        _dt = dt.Clone();
        DataRow dr;

        int startnum = Current_Page * DataGrid1.PageSize;
        int endnum = startnum + DataGrid1.PageSize;
        if (dt.Rows.Count < endnum)
            endnum = dt.Rows.Count;
        for (int i = startnum; i < endnum; i++)
        {
            dr = dt.NewRow();
            dr = dt.Rows[i];
            _dt.ImportRow(dr);
        }

        //先构造DataView
        return new DataView(_dt, "", "Tier_Sequence asc", DataViewRowState.CurrentRows);
    }

    /// <summary>
    /// Removes every Session key this page uses, so a new visit does not reuse tables from another
    /// catalog.
    /// </summary>
    protected void clearSeverCache()
    {
        if (Session["dtArc"] != null)
        {
            Session.Remove("dtArc");
        }

        if (Session["dtMj"] != null)
        {
            Session.Remove("dtMj");
        }

        if (Session["dtHj"] != null)
        {
            Session.Remove("dtHj");
        }
        if (Session["AlCId"] != null)
            Session.Remove("AlCId");

        if (Session["ArrL"] != null)
            Session.Remove("ArrL");

        if (Session["_dtT"] != null)
        {
            Session.Remove("_dtT");
        }
    }

    /// <summary>
    /// Reads the parent category from Session when cached, and on later requests uses it as is.
    /// Otherwise it queries the category and caches it only when rows come back; with no rows the
    /// labels are left unchanged.
    /// </summary>
    protected void ArcCateGoryInfo()
    {
        DataRow dr = null;
        if (Session["dtArc"] != null)
        {
            dt = (DataTable)Session["dtArc"];
            dr = dt.Rows[0];
        }
        else
        {
            dt = clpub.getSingleCategory(tempDBcon, uid, psw, cid);
            if (dt.Rows.Count > 0)
            {
                Session["dtArc"] = dt;
                dr = dt.Rows[0];
            }
        }
        if (dr != null)
        {
            lb_arCNo.Text = dr["ArchiveNo"].ToString();
            lb_arNO.Text = dr["gdbh"].ToString();
            lb_allTno.Text = dr["QZH"].ToString();
            lb_subject.Text = dr["subject"].ToString();
            lb_classno.Text = dr["FLH"].ToString();
            lb_GeogID.Text = dr["GeogID"].ToString();
            if (xtype == "addfile")
            {

                // In "addfile" mode the header's first row shows type, author and tag. Removing
                // index 1 twice drops the second and third rows.
                ftb.Rows[0].Cells[0].InnerText = "类型:";
                ftb.Rows[0].Cells[1].InnerText = dr["subject"].ToString();
                ftb.Rows[0].Cells[2].InnerText = "责任者:";
                ftb.Rows[0].Cells[3].InnerText = dr["author"].ToString();
                ftb.Rows[0].Cells[4].InnerText = "编号:";
                ftb.Rows[0].Cells[5].InnerText = dr["tag"].ToString();
                ftb.Height = "23px";
                ftb.Rows.Remove(ftb.Rows[1]);
                ftb.Rows.Remove(ftb.Rows[1]);
            }
        }
    }

    //下边三个function操作用来实现分页时呈现当前页面状态##
    private void firstpage_Click(object sender, System.EventArgs e)
    {
        DataGrid1.CurrentPageIndex = 0;
        Current_Page = 0;
        DGBind();
    }
    private void prevpage_Click(object sender, System.EventArgs e)
    {
        // On the first page the index stays at 0 and the grid simply rebinds.
        if (DataGrid1.CurrentPageIndex > 0)
        {
            DataGrid1.CurrentPageIndex = DataGrid1.CurrentPageIndex - 1;
            Current_Page = DataGrid1.CurrentPageIndex;
        }
        DGBind();
    }
    private void nextpage_Click(object sender, System.EventArgs e)
    {
        //如果当前页面加一小于总页数

        if (DataGrid1.CurrentPageIndex + 1 < DataGrid1.PageCount)
        {
            DataGrid1.CurrentPageIndex = DataGrid1.CurrentPageIndex + 1;
        }
        Current_Page = DataGrid1.CurrentPageIndex;
        DGBind();
    }
    private void lastpage_Click(object sender, System.EventArgs e)
    {
        DataGrid1.CurrentPageIndex = DataGrid1.PageCount - 1;
        Current_Page = DataGrid1.CurrentPageIndex;
        DGBind();
    }
    //显示分页信息
    private void showPaginfo()
    {
        PageCount.Text = DataGrid1.PageCount.ToString();
        CurrentPage.Text = (DataGrid1.CurrentPageIndex + 1).ToString();
    }

    private void goPage_Click(object sender, System.Web.UI.ImageClickEventArgs e)
    {
        // IsNum returns 1 for blank or non-digit text, so bad input goes to page 1. "0" or a
        // number above PageCount fails the range check and nothing changes. Example: "3" with 5
        // pages selects index 2.
        short inum = IsNum(PageNo.Text);
        if (inum <= DataGrid1.PageCount && inum > 0)
        {
            DataGrid1.CurrentPageIndex = inum - 1;
            Current_Page = DataGrid1.CurrentPageIndex;
            DGBind();
        }
    }

    /// <summary>
    /// Wires the paging, add, submit and grid delete handlers; the grid's delete buttons raise
    /// DeleteCommand.
    /// </summary>
    private void InitializeComponent()
    {
        this.firstpage.Click += new System.EventHandler(this.firstpage_Click);
        this.prevpage.Click += new System.EventHandler(this.prevpage_Click);
        this.nextpage.Click += new System.EventHandler(this.nextpage_Click);
        this.lastpage.Click += new System.EventHandler(this.lastpage_Click);
        this.goPage.Click += new System.Web.UI.ImageClickEventHandler(this.goPage_Click);
        this.Button2.ServerClick += new System.EventHandler(this.Button2_ServerClick);
        this.Submit1.ServerClick += new System.EventHandler(this.Submit1_ServerClick);
        this.DataGrid1.DeleteCommand += new System.Web.UI.WebControls.DataGridCommandEventHandler(this.DataGrid1_DeleteCommand);
        this.Load += new System.EventHandler(this.Page_Load);

    }

    /// <summary>
    /// Appends a new row marked Action 1 to the Session table. ID and PieceNum become the current
    /// maximum plus one (example: IDs 5 and 9 give 10), so the primary key does not collide. On an
    /// empty table both maximums are DBNull, so ID falls back to auto-increment and PieceNum keeps
    /// its default of 1.
    /// </summary>
    private void Button2_ServerClick(object sender, System.EventArgs e)
    {
        initPara();

        _dtT = (DataTable)Session["_dtT"];
        DataRow drlast = null;
        DataRow _dr = _dtT.NewRow();
        _dr["Action"] = 1;
        _dr["filedate"] = DateTime.Parse(DateTime.Now.ToShortDateString());
        object maxID = _dtT.Compute("Max(ID)", "true");
        object maxedge = _dtT.Compute("Max(PieceNum)", "true");
        if (maxID != DBNull.Value)
        {
            _dr["ID"] = (int)maxID + 1;
        }
        if (maxedge != DBNull.Value)
        {
            _dr["PieceNum"] = (int)maxedge + 1;
        }
        if (_dtT.Rows.Count > 0)
        {
            // With no XTYPE parameter, sequence numbering continues from the maximum; any XTYPE
            // value sets 0.
            if (xtype == null)
            {
                object maxSeq = _dtT.Compute("Max(Tier_Sequence)", "true");
                if (maxSeq != DBNull.Value)
                {
                    _dr["Tier_Sequence"] = (int)maxSeq + 1;
                }
            }
            else
            {
                _dr["Tier_Sequence"] = 0;
            }

            // The previous row is the last one by table position, not by Tier_Sequence.
            drlast = _dtT.Rows[_dtT.Rows.Count - 1];//获得上一个实体记录

            // Either branch continues the page chain. Example: a previous row with PageNo 4 and
            // Pages 2 gives the new row PageNo 6.
            if ((bool)ViewState["chk"])
            {
                _dr["Subject"] = drlast["Subject"];
                _dr["FileNo"] = drlast["FileNo"];
                _dr["Tag"] = drlast["Tag"];
                _dr["Author"] = drlast["Author"];
                _dr["Description"] = drlast["Description"];
                _dr["Pages"] = drlast["Pages"];
                _dr["PageNo"] = Convert.ToInt32(drlast["PageNo"]) + Convert.ToInt32(drlast["Pages"]);
                _dr["MJ"] = drlast["MJ"];
                _dr["MJID"] = drlast["MJID"];
                _dr["QUANTITY"] = drlast["QUANTITY"];
                _dr["BGQX"] = drlast["BGQX"];
                _dr["FileDate"] = drlast["FileDate"];
                _dr["ArchiveNo"] = drlast["ArchiveNo"];
                _dr["Emergency"] = drlast["Emergency"];
                _dr["FLH"] = drlast["FLH"];
                _dr["GeogID"] = drlast["GeogID"];
                _dr["Kind"] = drlast["Kind"];
                _dr["Mode"] = drlast["Mode"];
                _dr["QZH"] = drlast["QZH"];
                _dr["Rela"] = drlast["Rela"];
                _dr["ZTC"] = drlast["ZTC"];
            }
            else
            {
                _dr["PageNo"] = Convert.ToInt32(drlast["PageNo"]) + Convert.ToInt32(drlast["Pages"]);
            }
        }
        else
        {
            // The first row takes its defaults from the cached parent category; if
            // Session["dtArc"] is absent, the row keeps only the column defaults and the values
            // set above.
            if (Session["dtArc"] != null)
            {
                DataTable dtn = (DataTable)Session["dtArc"];
                _dr["Subject"] = dtn.Rows[0]["Subject"];
                _dr["FileDate"] = dtn.Rows[0]["FileDate"];
                _dr["Tag"] = dtn.Rows[0]["Tag"];
                _dr["Author"] = dtn.Rows[0]["Author"];
                _dr["MJ"] = dtn.Rows[0]["MJ"];
                _dr["MJID"] = dtn.Rows[0]["MJID"];
                _dr["BGQX"] = dtn.Rows[0]["BGQX"];
                if (xtype == "addfile")
                {
                    _dr["Tier_Sequence"] = 0;
                    // int.Parse throws if maxTier is missing from the query string.
                    maxTier = int.Parse(Request.QueryString["maxTier"]);
                    _dr["PieceNum"] = maxTier + 1;
                    _dr["FileDate"] = DateTime.Now;
                }
                _dr["QUANTITY"] = dtn.Rows[0]["QUANTITY"];
                _dr["Pages"] = 1;
                _dr["ArchiveNo"] = dtn.Rows[0]["ArchiveNo"];
                _dr["Emergency"] = dtn.Rows[0]["Emergency"];
                _dr["FLH"] = dtn.Rows[0]["FLH"];
                _dr["GeogID"] = dtn.Rows[0]["GeogID"];
                _dr["Kind"] = dtn.Rows[0]["Kind"];
                _dr["Mode"] = dtn.Rows[0]["Mode"];
                _dr["QZH"] = dtn.Rows[0]["QZH"];
                _dr["Rela"] = dtn.Rows[0]["Rela"];
                _dr["ZTC"] = dtn.Rows[0]["ZTC"];
            }

        }
        _dtT.Rows.Add(_dr);

        Session["_dtT"] = _dtT;

        // Moves to the page that holds the new last row. Example with PageSize 10: 21 rows give
        // 21%10=1, so the index is 21/10=2; 20 rows give 0, so the index is 20/10-1=1.
        DataGrid1.CurrentPageIndex = _dtT.Rows.Count % DataGrid1.PageSize > 0 ? _dtT.Rows.Count / DataGrid1.PageSize : _dtT.Rows.Count / DataGrid1.PageSize - 1; //Count - 每页显示的记录条数 
        Current_Page = DataGrid1.CurrentPageIndex;					//最后一页
        DGBind();
    }

    /// <summary>
    /// Copies edits stored by saveEnter in ViewState["_dtE"] back into matching rows, found by ID.
    /// Only rows with Action 1 are changed, and AcceptChanges commits each one.
    /// </summary>
    private void fillEnter(DataTable dtT)
    {

        if (this.ViewState["_dtE"] != null)
        {
            DataTable _dtE = new DataTable();
            _dtE = (DataTable)this.ViewState["_dtE"];
            DataRow _dr;
            foreach (DataRow _drE in _dtE.Rows)
            {

                _dr = dtT.Rows.Find(_drE["ID"]);
                if (_dr != null)
                {
                    if (Convert.ToInt32(_dr["Action"]) == 1)
                    {
                        _dr["Tier_Sequence"] = _drE["Tier_Sequence"];
                        _dr["FileNo"] = _drE["FileNo"];
                        _dr["Subject"] = _drE["Subject"];
                        _dr["FileDate"] = _drE["FileDate"];
                        _dr["Author"] = _drE["Author"];
                        _dr["Description"] = _drE["Description"];
                        _dr.AcceptChanges();
                    }
                }
            }
        }
    }

    /// <summary>
    /// Reads the text inputs of grid items whose rows are new (Action 1) into a table of edits
    /// keyed by ID. The table is stored in ViewState["_dtE"] for fillEnter only when it holds at
    /// least one row.
    /// </summary>
    public void saveEnter()
    {
        DataTable _dtT = (DataTable)Session["_dtT"];
        DataTable _dt = new DataTable();
        _dt = _dtT.Clone();

        int rownum = 1;
        foreach (DataGridItem ITEM in DataGrid1.Items)
        {
            if (ITEM.ItemType == ListItemType.Item || ITEM.ItemType == ListItemType.AlternatingItem)//item型
            {
                rownum = ITEM.ItemIndex;
                // DataKeys is indexed by ItemIndex, so only rows on the page currently bound can
                // be read.
                DataRow _dr = _dtT.Rows.Find(DataGrid1.DataKeys[rownum]);
                if (Convert.ToInt32(_dr["Action"]) == 1)
                {
                    DataRow _dr2 = _dt.NewRow();
                    _dr2["FileNo"] = ((HtmlInputText)ITEM.FindControl("FileNo")).Value;
                    _dr2["Subject"] = ((HtmlInputText)ITEM.FindControl("Title")).Value;
                    _dr2["Author"] = ((HtmlInputText)ITEM.FindControl("Assumer")).Value;
                    _dr2["Description"] = ((HtmlInputText)ITEM.FindControl("Remark")).Value;
                    _dr2["Action"] = 1;
                    _dr2["ID"] = _dr["ID"];
                    _dt.ImportRow(_dr2);
                    _dt.AcceptChanges();

                }
            }
        }
        if (_dt != null && _dt.Rows.Count > 0)
        {
            this.ViewState["_dtE"] = _dt;
        }

    }

    /// <summary>
    /// Called from client script with read-write Session access, so it can change the cached table.
    /// A Rowid that matches no row leaves _dr null, and text that the target column's type cannot
    /// convert makes the assignment throw.
    /// </summary>
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public string blur_saveEnter(int Rowid, string FieldName, string FieldValue)
    {

        DataTable _dtT = (DataTable)Session["_dtT"];
        DataRow _dr = _dtT.Rows.Find(Rowid);
        _dr[FieldName] = FieldValue;
        _dr.AcceptChanges();

        // After a Pages change, PageNo is rebuilt in table order: each row after the first gets
        // the previous row's PageNo plus its Pages. Example: if the first row (PageNo 1) changes
        // Pages from 3 to 5, the second row's PageNo becomes 6 instead of 4, and later rows shift
        // with it.
        if (FieldName == "Pages")
        {
            DataRow drlast = null;
            foreach (DataRow dr in _dtT.Rows)
            {
                if (drlast != null)
                {
                    dr.BeginEdit();
                    dr["PageNo"] = Convert.ToInt32(drlast["Pages"]) + Convert.ToInt32(drlast["PageNo"]);
                }
                else
                {
                    drlast = dr;
                }
                _dtT.AcceptChanges();
                drlast = dr;
            }
        }
        Session["_dtT"] = _dtT;
        // Returns the value as stored by the column, so the client sees the converted form.
        return _dr[FieldName].ToString();
    }

    // 日期验证
    private string IsDateString(string sDate)
    {
        //每月天数设定
        int[] iMonDays = { 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31 };
        string[] sDateArr = new string[3];
        sDateArr = sDate.Split('-');
        if (sDateArr.Length != 3)
        {
            return System.DateTime.Now.ToString();
        }
        if (sDateArr[1].Length > 2 || sDateArr[2].Length > 2)
        {
            return System.DateTime.Now.ToString();
        }
        int iYear = int.Parse(sDateArr[0]);
        int iMonth = int.Parse(sDateArr[1]);
        int iDay = int.Parse(sDateArr[2]);
        //验证年、月
        if (iYear < 1900 || iYear > 2100)
        {
            return System.DateTime.Now.ToString();
        }
        if ((iYear % 4 == 0 && iYear % 100 != 0) || (iYear % 400 == 0))
        {
            iMonDays[1] = 29;
        }
        if (iMonth < 1 || iMonth > 12)
        {
            return System.DateTime.Now.ToString();
        }
        if (iDay < 1 || iDay > iMonDays[iMonth - 1])
        {
            return System.DateTime.Now.ToString();
        }
        return sDate;
    }

    // 验证是否数字
    public static short IsNum(string str)
    {
        if (str.Trim() == "")
            return 1;
        for (int i = 0; i < str.Length; i++)
        {
            if (str[i] < '0' || str[i] > '9')
            {
                return 1;
            }
        }
        return short.Parse(str);
    }
    //显示密级
    public string MjList(object objId)
    {
        System.Text.StringBuilder sb = new System.Text.StringBuilder("");
        short _Id = 5;
        if (!Convert.IsDBNull(objId))
            _Id = Convert.ToInt16(objId);
        if (Session["dtMj"] != null)
        {
            dtMj = (DataTable)Session["dtMj"];
            for (int i = 0; i < dtMj.Rows.Count; i++)
            {
                sb.Append("<option value='");
                short _curId = Convert.ToInt16(dtMj.Rows[i]["MjID"]);
                sb.Append(_curId.ToString() + "'");
                if (_Id == _curId)
                    sb.Append(" selected>");
                else
                    sb.Append(">");
                sb.Append(_curId + "-" + dtMj.Rows[i]["Name"].ToString() + "</option>");
            }

        }
        return sb.ToString();
    }
    //显示火急
    public string HjList(object objStr)
    {
        System.Text.StringBuilder sb = new System.Text.StringBuilder("");
        string _Str = "";
        string _curStr = "";
        if (!Convert.IsDBNull(objStr))
            _Str = Convert.ToString(objStr);
        if (_Str == "")
            sb.Append("<option value=\"\" selected></option>");
        if (Session["dtHj"] != null)
        {
            dtHj = (DataTable)Session["dtHj"];
            for (int i = 0; i < dtHj.Rows.Count; i++)
            {
                _curStr = Convert.ToString(dtHj.Rows[i]["Emergency"]);
                sb.Append("<option value='");
                sb.Append(_curStr + "'");
                if (_Str == _curStr)
                    sb.Append(" selected>");
                else
                    sb.Append(">");
                sb.Append(_curStr + "</option>");
            }
        }
        return sb.ToString();
    }

    /// <summary>
    /// Builds suffix options from the file template table, matching case-insensitively. It reuses
    /// the dtHj field as its scratch table.
    /// </summary>
    public string SuffixList(object objStr)
    {
        System.Text.StringBuilder sb = new System.Text.StringBuilder("");
        string _Str = "";
        string _curStr = "";
        if (!Convert.IsDBNull(objStr))
            _Str = Convert.ToString(objStr);
        if (_Str == "")
            sb.Append("<option value=\"\" selected></option>");
        if (Session["dtSuffix"] != null)
        {
            dtHj = (DataTable)Session["dtSuffix"];
            for (int i = 0; i < dtHj.Rows.Count; i++)
            {
                _curStr = Convert.ToString(dtHj.Rows[i]["Suffix"]);
                sb.Append("<option value='");
                sb.Append(_curStr + "'");
                if (_Str.ToLower() == _curStr.ToLower())
                    sb.Append(" selected>");
                else
                    sb.Append(">");
                sb.Append(_curStr + "</option>");
            }
        }
        return sb.ToString();
    }

    /// <summary>
    /// Returns "disabled" for any value whose text is not empty; DBNull gives "", so such a field
    /// stays enabled.
    /// </summary>
    public string Isdisabled(object objStr)
    {
        if (objStr.ToString() == "")
            return "";
        else return "disabled";
    }



    /// <summary>
    /// Order: load the Session table, fetch the other-field references for pid, delete entries
    /// queued by grid deletions, then insert or update each row and refresh its references. Finally
    /// it saves the table, rebinds and sends a script back to the opener.
    /// </summary>
    private void Submit1_ServerClick(object sender, System.EventArgs e)
    {
        initPara();
        _dtT = (DataTable)Session["_dtT"];
        ZaltaTro.ClTo_U.Cls_UpdateCatalog uc = new ZaltaTro.ClTo_U.Cls_UpdateCatalog();
        ZaltaTro.ClTo_A.Cls_AddFile af = new ZaltaTro.ClTo_A.Cls_AddFile();
        ZaltaTro.ClTo_R.Cls_ReFieldValue refv = new ZaltaTro.ClTo_R.Cls_ReFieldValue();
        ZaltaTro.ClTo_G.Cls_GetOtherFieldRefer getOFR = new ZaltaTro.ClTo_G.Cls_GetOtherFieldRefer();
        ZaltaTro.ClTo_U.Cls_UpdateOtherFieldRefers updateOFR = new ZaltaTro.ClTo_U.Cls_UpdateOtherFieldRefers();
        DataTable _dtCate = new DataTable();
        getOFR.CID = pid;
        getOFR.GetOtherFieldRefer(ref tempDBcon);

        /**********清空进入过的回收站记录*/
        if (Session["AlCId"] != null)
        {
            int[] id = (int[])Session["AlCId"];
            int temp = 0;

            int k = 0;
            DataTable dt = clpub.getCategory(tempDBcon, uid, psw, pid, -888);
            if (dt.Rows.Count > 0)
            {
                System.Collections.IEnumerator iEnumerator = id.GetEnumerator();
                int[] idvalue = new int[dt.Rows.Count];
                foreach (DataRow dr in dt.Rows)
                {
                    idvalue[k] = Convert.ToInt32(dr["ID"]);
                    k++;
                }
                ArrayList targetArray = ArrayList.Adapter(idvalue);
                while (iEnumerator.MoveNext())
                {
                    temp = Convert.ToInt32(iEnumerator.Current);
                    if (targetArray.Contains(temp))
                    {

                        GARRAVEX.DbFun.DrEdit drEdit = new GARRAVEX.DbFun.DrEdit();
                        drEdit.DrDelCatalog(temp);
                    }
                }


            }

        }
        foreach (DataRow _dr in _dtT.Rows)
        {
            // The (short) casts depend on the Action column being Int16.
            if ((short)_dr["Action"] == 1)
            {
                af.Tier_Sequence = Convert.ToInt32(_dr["Tier_Sequence"]);
                af.Operation = "新建条目";
                af.OperationUid = uid;
                af.Password = psw;
                af.ToFolderID = cid;
                af.Suffix = ".txt";
                af.Pages = Convert.ToInt16(FormatValue(_dr["Pages"], 1));
                af.BGQX = Convert.ToInt16(FormatValue(_dr["BGQX"], 1));
                af.Quantity = Convert.ToInt16(FormatValue(_dr["Quantity"], 1));
                af.MjID = Convert.ToInt16(FormatValue(_dr["MJID"], 1));
                af.Emergency = _dr["Emergency"].ToString();
                af.FLH = _dr["FLH"].ToString();
                af.GeogID = _dr["GeogID"].ToString();
                af.Kind = Convert.ToInt16(FormatValue(_dr["Kind"], 1));
                af.Mode = Convert.ToInt16(FormatValue(_dr["Mode"], 1));
                af.QZH = _dr["QZH"].ToString();
                af.Rela = _dr["Rela"].ToString();
                af.ZTC = _dr["ZTC"].ToString();
                af.ArchiveNO = _dr["ArchiveNo"].ToString();
                af.Suffix = _dr["Suffix"].ToString();
                af.Subject = _dr["Subject"].ToString();
                af.FileDate = _dr["FileDate"].ToString();
                af.Author = _dr["Author"].ToString();
                af.Tag = _dr["Tag"].ToString();
                af.Description = _dr["Description"].ToString();
                // AddFile returns a table whose first row carries the new record's ID. The local
                // ID is replaced only when no other row already uses it, because the primary key
                // would reject a duplicate. Action becomes 0, so a second submit updates this row
                // instead of inserting it again.
                _dtCate = af.AddFile(ref  tempDBcon);

                if (_dtCate.Rows.Count > 0)
                {
                    int _atid = Convert.ToInt32(_dtCate.Rows[0]["ID"]);
                    if (!_dtT.Rows.Contains(_atid))
                    {
                        _dr["ID"] = _dtCate.Rows[0]["ID"];
                    }
                    _dr["Action"] = 0;
                }

            }
            else if ((short)_dr["Action"] == 0)
            {
                uc.Author = _dr["Author"].ToString();
                uc.Description = _dr["Description"].ToString();
                uc.Emergency = _dr["Emergency"].ToString();
                // Updates always send the literal text "NULL" for Rela.
                uc.Rela = "NULL";
                uc.Pages = Convert.ToInt16(FormatValue(_dr["Pages"], 1));
                uc.BGQX = Convert.ToInt16(FormatValue(_dr["BGQX"], 1));
                uc.MjID = Convert.ToInt16(FormatValue(_dr["MJID"], 1));
                uc.OperationUid = uid;
                uc.Password = psw;
                uc.CID = Convert.ToInt32(_dr["ID"]);
                uc.Tag = _dr["Tag"].ToString();
                uc.FileDate = _dr["FileDate"].ToString();
                uc.Subject = _dr["Subject"].ToString();
                uc.GeogID = _dr["GeogID"].ToString();
                uc.FLH = _dr["FLH"].ToString();
                uc.Quantity = Convert.ToInt16(FormatValue(_dr["Quantity"], 1));
                uc.UpdateCatalog(ref tempDBcon);
                // Tier_Sequence is written by a separate field-value update after the main record
                // update.
                refv.OperationUid = uid;
                refv.Password = psw;
                refv.ID = Convert.ToInt32(_dr["ID"]);
                refv.FieldName = "Tier_Sequence";
                refv.FieldValue = _dr["Tier_Sequence"].ToString();
                refv.ReFieldValue(ref tempDBcon);
            }
            // Runs for every row whatever its Action, including new rows for which AddFile
            // returned no rows and which keep their local ID.
            updateOFR.CID = Convert.ToInt32(_dr["ID"]);
            updateOFR.FromDatabaseName = ClsPub.DB;
            updateOFR.FromServerName = ClsPub.SV;
            updateOFR.FromCID = pid;
            updateOFR.UpdateOtherFieldRefers(ref tempDBcon);
        }
        Session["_dtT"] = _dtT;
        DGBind();
        // Sets AddFlag to 1 in the frame named right (or the frame two levels up) of the window
        // that opened this dialog and submits it. If that fails, it submits the opener's own form.
        // Either way it then closes the window.
        Response.Write("<script>try{prw = window.dialogArguments.parent.right;");
        Response.Write("if(!prw) prw = window.dialogArguments.parent.parent.right;");
        Response.Write("prw.document.all(\"AddFlag\").value = 1;");
        Response.Write("prw.document.forms[0].submit();}catch(e){window.dialogArguments.document.forms[0].submit();}");
        Response.Write("window.close();</script>");
    }

    /// <summary>
    /// Queues the deleted ID in ArrL and AlCId for Submit1 and removes the row from the Session
    /// table. It then renumbers PieceNum from 1 and rebuilds PageNo from 1. Example: rows with
    /// Pages 3, 2 and 4 get PageNo 1, 4 and 6 and PieceNum 1, 2 and 3.
    /// </summary>
    private void DataGrid1_DeleteCommand(object source, System.Web.UI.WebControls.DataGridCommandEventArgs e)
    {
        initPara();

        //删除之前，先删除编辑有效回收站中编辑记录
        int _DgId = (int)DataGrid1.DataKeys[e.Item.ItemIndex];

        if (Session["ArrL"] != null)
        {
            arrL = (ArrayList)Session["ArrL"];
        }
        else
        {
            arrL = new ArrayList();
        }
        arrL.Add(_DgId);
        Session["ArrL"] = arrL;
        // ToArray with Int32 produces the int[] that Submit1 reads from Session["AlCId"].
        Session["AlCId"] = (int[])arrL.ToArray(Type.GetType("System.Int32"));
        _dtT = (DataTable)Session["_dtT"];
        DataRow[] drD = _dtT.Select("ID = " + _DgId, "Tier_Sequence asc");
        if (drD.Length > 0)
            _dtT.Rows.Remove(drD[0]);
        _dtT.AcceptChanges();
        int pageNo = 1;
        int pages = 0;
        int _edge = 1;
        foreach (DataRow _dr in _dtT.Rows)
        {
            _dr["PageNo"] = pageNo + pages;
            _dr["PieceNum"] = _edge;
            pageNo = Convert.ToInt32(_dr["PageNo"]);
            pages = Convert.ToInt32(_dr["Pages"]);
            _edge++;
        }
        Session["_dtT"] = _dtT;
        //如果当前页面只有一条记录且当前页数大于0
        if (DataGrid1.Items.Count == 1 && DataGrid1.CurrentPageIndex > 0)
        {
            DataGrid1.CurrentPageIndex = DataGrid1.CurrentPageIndex - 1;
            Current_Page = DataGrid1.CurrentPageIndex;
        }
        DGBind();
    }

    private void WebForm2_Unload(object sender, System.EventArgs e)
    {
    }

    /// <summary>
    /// Closes the connection if one was fetched and clears every Session key this page uses.
    /// </summary>
    private void archiveEnter_UnLoad(object sender, System.EventArgs e)
    {
        if (tempDBcon != null)
        {
            tempDBcon.Close();
        }
        clearSeverCache();
    }
}
