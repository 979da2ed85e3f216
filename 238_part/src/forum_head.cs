/*
 * Builds a greeting for the current user in Uname and hides the ReturnMain element when the
 * request URL contains Forum_Main. On the first request it runs a login check with the SV and DB
 * query values. It then takes the user connection's name, replaces it with the first
 * registered-user row (UserCName plus DRZW) when one is returned, and appends a greeting suffix.
 * For the 所有用户 account it blanks the greeting. Finally it closes the SQL connection that the query
 * used.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Runtime.CompilerServices;
using System.Diagnostics;

public partial class Forum_Head : System.Web.UI.UserControl
{

    [AccessedThroughProperty("ReturnMain")]
    private HtmlGenericControl _ReturnMain;

    [AccessedThroughProperty("Div1")]
    private HtmlGenericControl _Div1;

    [AccessedThroughProperty("Find1")]
    private Find _Find1;

    [AccessedThroughProperty("Div2")]
    private HtmlGenericControl _Div2;

    [AccessedThroughProperty("TD1")]
    private HtmlTableCell _TD1;

    /// <summary>
    /// Set on every load and ends as either "name,你好!" or an empty string.
    /// </summary>
    public object Uname;
    private ClsPub clpub;

    public Forum_Head()
    {
        // Wiring the handlers in the constructor makes Page_Init and Page_Load run during the
        // control's normal lifecycle.
        this.Load += new System.EventHandler(Page_Load);
        this.Init += new System.EventHandler(Page_Init);

        clpub = new ClsPub();

    }

    protected virtual HtmlGenericControl ReturnMain
    {
        get
        {
            return this._ReturnMain;
        }

        // A Synchronized setter locks on the control instance while the field is assigned.
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            this._ReturnMain = value;
        }
    }

    protected virtual HtmlGenericControl Div1
    {
        get
        {
            return this._Div1;
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            this._Div1 = value;
        }
    }

    protected virtual Find Find1
    {
        get
        {
            return this._Find1;
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            this._Find1 = value;
        }
    }

    protected virtual HtmlGenericControl Div2
    {
        get
        {
            return this._Div2;
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            this._Div2 = value;
        }
    }

    protected System.Web.Profile.DefaultProfile Profile
    {
        get { return (System.Web.Profile.DefaultProfile)this.Context.Profile; }
    }

    protected ASP.global_asax ApplicationInstance
    {
        get { return (ASP.global_asax)this.Context.ApplicationInstance; }
    }

    [DebuggerStepThrough()]
    private void InitializeComponent()
    {
    }

    protected virtual HtmlTableCell TD1
    {
        get
        {
            return this._TD1;
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            this._TD1 = value;
        }
    }

    #region 事件代码

    private void Page_Init(System.Object sender, System.EventArgs e)
    {
        InitializeComponent();
    }

    private void Page_Load(System.Object sender, System.EventArgs e)
    {
        // The login check runs only on the first request, not on postbacks.
        if (!this.Page.IsPostBack)
        {
            LoginAnyone gr = new LoginAnyone();
            gr.CheckLogin(Request.QueryString["SV"], Request.QueryString["DB"]);
        }

        GARRAVEXLibrary.GARRAVEX_UserConn uconn = new GARRAVEXLibrary.GARRAVEX_UserConn();
        Uname = uconn.UserCName;

        // This is a substring match on the raw URL, so a match anywhere in the path or query hides
        // the element.
        if (Request.RawUrl.IndexOf("Forum_Main") != -1)
        {
            ReturnMain.Attributes.Add("style", "DISPLAY:none;");
        }

        ZaltaTro.ClTo_G.Cls_GetRegUser GetUser = new ZaltaTro.ClTo_G.Cls_GetRegUser();
        SqlConnection conn = uconn.U_GetSqlDBconn();
        DataTable DT = GetUser.GetRegUser(ref conn);
        // With no rows, Uname keeps the connection's name; for example, UserCName "A" and DRZW "B"
        // give "AB", then "AB,你好!".
        if (DT != null && DT.Rows.Count > 0)
        {
            Uname = DT.Rows[0]["UserCName"] + (Convert.IsDBNull(DT.Rows[0]["DRZW"]) ? "" : DT.Rows[0]["DRZW"].ToString());
        }

        Uname = Uname + ",你好!";

        // A null UserCName is treated as empty, so Equals returns false instead of throwing.
        if (string.Equals(uconn.UserCName ?? "", "所有用户"))
        {
            Uname = "";
        }

        conn.Close();
    }

    #endregion
}
