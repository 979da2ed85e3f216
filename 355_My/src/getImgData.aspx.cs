/// <summary>
/// Returns a script or image record from the database as raw bytes, chosen by the XType query
/// value. Page_Load first captures the site's server and database names. ReadScript loads the user
/// script table, and ReadDBImg loads the contents stored for one day-book entry, narrowed to a
/// single ImgID. Both branches close their connection in a finally block and pass a DataView to
/// ResponseOut. ResponseOut answers 404 for an empty view; otherwise it picks an image content type
/// from the first row's Suffix and writes that row's Content bytes. Page_Load writes nothing for
/// any other XType.
/// </summary>
public class Web_getImgData : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    protected new System.Web.HttpApplication ApplicationInstance
    {
        get
        {
            return this.Context.ApplicationInstance;
        }
    }

    protected new System.Web.Profile.DefaultProfile Profile
    {
        get
        {
            return ((System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }

    protected virtual System.Web.UI.HtmlControls.HtmlForm form1
    {
        get
        {
            return this._form1;
        }

        [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            this._form1 = value;
        }
    }

    [System.Runtime.CompilerServices.AccessedThroughProperty("form1")]
    private System.Web.UI.HtmlControls.HtmlForm _form1;

    private string _svName;

    private string _dbName;

    public Web_getImgData()
    {
        this.Load += new System.EventHandler(Page_Load);
    }

    public void GetSvDb()
    {
        //服务器名、数据库: the site's own (SysInitVal.ini), whose guest and role login the page uses; never ones the query names
        _svName = (ASClass.DbConn.SvName);
        _dbName = (ASClass.DbConn.DbName);
    }

    private void Page_Load(object sender, System.EventArgs e)
    {
        GetSvDb();

        string XType = Microsoft.VisualBasic.Strings.Trim(Request.QueryString["XType"]);
        // The comparison is exact and case-sensitive, so readscript or an absent XType matches
        // neither branch.
        if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(XType, "ReadScript", false) == 0)
        {
            ZaltaTro.ClTo_G.Cls_GetUserScript oGUserScript = new ZaltaTro.ClTo_G.Cls_GetUserScript();
            System.Data.SqlClient.SqlConnection cn = ASClass.DbConn.GetConn(_svName, _dbName);
            oGUserScript.OperationUid = ASClass.DbConn.UserID;
            oGUserScript.Password = ASClass.DbConn.UserPsw;
            System.Data.DataTable dt;
            try { dt = oGUserScript.GetUserScript(ref cn); }
            finally { cn.Close(); }
            // An empty filter and sort keep every current row in table order, so ResponseOut
            // serves the first row returned.
            System.Data.DataView dvw = new System.Data.DataView(dt, "", "", System.Data.DataViewRowState.CurrentRows);
            ResponseOut(dvw);
        }
        else if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(XType, "ReadDBImg", false) == 0)
        {
            ZaltaTro.ClTo_G.Cls_GetFileContent oGFileContent = new ZaltaTro.ClTo_G.Cls_GetFileContent();
            System.Data.SqlClient.SqlConnection cn = ASClass.DbConn.GetConn(_svName, _dbName);
            oGFileContent.OperationUid = ASClass.DbConn.UserID;
            oGFileContent.Password = ASClass.DbConn.UserPsw;
            // The table name passed on carries the trimmed ImgID after a ### marker, so the
            // request's ImgID is used both here and in the row filter below.
            oGFileContent.TableName = "DayBookImg," + "###" + Microsoft.VisualBasic.Strings.Trim(Request.QueryString["ImgID"]);
            string dayBookID = Microsoft.VisualBasic.Strings.Trim(Request.QueryString["dayBookID"]);
            string BID = Microsoft.VisualBasic.CompilerServices.Conversions.ToLong(Request.QueryString["BID"]).ToString();
            string ImgID = Microsoft.VisualBasic.Strings.Trim(Request.QueryString["ImgID"]);
            oGFileContent.CID = Microsoft.VisualBasic.CompilerServices.Conversions.ToLong(dayBookID);
            // BID is converted to long, back to text, then to int. A value beyond the int range
            // makes the checked cast throw.
            oGFileContent.ID = checked((int)(Microsoft.VisualBasic.CompilerServices.Conversions.ToLong(BID)));
            System.Data.DataTable dt;
            try { dt = oGFileContent.GetFileContent(cn); }
            finally { cn.Close(); }
            // Doubling single quotes keeps an ImgID such as a'b a literal string inside the
            // RowFilter expression.
            System.Data.DataView dvw = new System.Data.DataView(dt, "ImgID='" + ImgID.Replace("'", "''") + "'", "", System.Data.DataViewRowState.CurrentRows);
            ResponseOut(dvw);           
        }
    }

    public void ResponseOut(System.Data.DataView dataV)
    {
        if (dataV.Count == 0)
        {
            Response.StatusCode = 404;
            return;
        }
        string suffix = Microsoft.VisualBasic.Strings.Trim(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dataV[0]["Suffix"]));
        string ContentType = string.Empty;
        string lcaseSuffix = Microsoft.VisualBasic.Strings.LCase(suffix);
        if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(lcaseSuffix, ".gif", false) == 0)
        {
            ContentType = "image/gif";
        }
        else if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(lcaseSuffix, ".jpg", false) == 0 || Microsoft.VisualBasic.CompilerServices.Operators.CompareString(lcaseSuffix, ".jpeg", false) == 0)
        {
            ContentType = "image/jpeg";
        }
        else if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(lcaseSuffix, ".bmp", false) == 0)
        {
            ContentType = "image/bmp";
        }
        else
        {
            ContentType = "image/*";
        }

        Response.ContentType = ContentType;
        // Only the first row's Content is written, cast directly to a byte array.
        Response.BinaryWrite((byte[])dataV[0]["Content"]);
    }
}
