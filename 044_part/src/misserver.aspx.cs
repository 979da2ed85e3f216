/*
 * Shows the databases of one server as a grid of links, each pointing to misDataBase.aspx with the
 * server and database in its query string. Page_Load fills the page's fields from ClsPub statics
 * and the query string through initPara, then database_DGBind fetches and binds the list.
 * database_info_ItemDataBound renders each row as HTML and labels it through DBname. The shared
 * connection dbcon lives for one request and is closed at the end of Page_Load. getTotalUsrNum
 * separately counts visits kept in an XML file.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.IO;
using System.Data.SqlClient;
using System.Web.SessionState;
using System.Xml.Serialization;
using System.ComponentModel;

public partial class MisFrame_MisServer : System.Web.UI.Page
{
    /// <summary>
    /// Each data row's first cell is replaced with generated HTML in database_info_ItemDataBound.
    /// </summary>
    protected DataGrid database_info;
    /// <summary>
    /// When this is "1" at load, the grid is rebuilt even on a postback, and the flag is then reset
    /// to "0".
    /// </summary>
    protected HtmlInputHidden AddFlag;
    protected string psw;
    protected string servername;
    protected string SVn;
    protected string DBn;
    protected int uid;
    /// <summary>
    /// Name of a database to flag as failed in DBname; taken from the FCDB query value.
    /// </summary>
    protected string failconDB;
    public string sv_desc;
    protected int bLogcount = 0;
    protected int oDuecount = 0;
    protected int pcount = 0;
    public string gAID;
    public string sVer;

    /// <summary>
    /// Pixel height computed in database_DGBind from the row count.
    /// </summary>
    public double height;

    protected DataTable dt;
    protected DataView dv;
    protected ClsPub clpub;
    protected SqlConnection dbcon;

    /// <summary>
    /// Requires a nonzero ClsPub.OperationUid; otherwise the request is handed to error.aspx.
    /// </summary>
    private void initPara()
    {

        if (ClsPub.OperationUid == 0)
        {
            Server.Transfer("error.aspx");
        }
        SVn = ClsPub.curSV;
        DBn = ClsPub.curDB;
        uid = ClsPub.OperationUid;
        psw = ClsPub.Password;
        clpub = new ClsPub();
        servername = Request.QueryString["SV"];
        failconDB = Request.QueryString["FCDB"];
        sv_desc = Request.QueryString["SVDesc"];
        sVer = ClsPub.sUserVer;
        dbcon = clpub.Getcn(SVn, DBn);
        // The same connection is also kept on clpub as cnQuatatix, besides being passed to each
        // clpub call.
        clpub.cnQuatatix = dbcon;
        // A missing or empty SVDesc falls back to the server name, which the row links then carry.
        if (sv_desc == null || sv_desc == "")
        {
            sv_desc = servername;
        }
    } 
    private void Page_Load(object sender, System.EventArgs e)
    {
        try
        {
            if (this.AddFlag.Value == "1")
            {
                initPara();
                database_DGBind();
                this.AddFlag.Value = "0";
            }
            else
            {
                // Only the first request also runs IsAdmin. A postback without the flag binds
                // nothing, and the grid keeps its state from the previous request.
                if (!this.Page.IsPostBack)
                {
                    initPara();
                    clpub.IsAdmin(dbcon, uid, psw);
                    database_DGBind();
                }
 
            }
        }
        catch
        {
        }
        finally
        {
            // dbcon stays null when initPara did not run, for example on a plain postback, so it
            // is checked before closing.
            if (dbcon != null)
            {
                dbcon.Close();
            }
        }

    }
    /// <summary>
    /// Reads xmlcounter.xml from the page folder. On the first call in a session it appends a row
    /// describing the client and rewrites the file with its schema. It returns the row count: with
    /// 41 stored rows, a new session gets "42", and later calls in that session also get "42"
    /// without writing.
    /// </summary>
    public string getTotalUsrNum()
    {
        String strXmlFileToLoad;
        strXmlFileToLoad = "xmlcounter.xml";

        DataSet ds = new DataSet();
        FileStream fsReadXml = new System.IO.FileStream(Server.MapPath(strXmlFileToLoad), System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite);
        ds.ReadXml(fsReadXml);
        fsReadXml.Close();

        if (Session["counter"] == null)
        {
            DataRow row;
            row = ds.Tables[0].NewRow();
            row["UserAgent"] = Request.UserAgent;
            row["UserHostAddress"] = Request.UserHostAddress;
            row["UserHostName"] = Request.UserHostName;

            HttpBrowserCapabilities bc = Request.Browser;

            row["BrowserType"] = bc.Type;
            row["BrowserName"] = bc.Browser;
            row["MajorVersion"] = bc.MajorVersion.ToString();
            row["Platform"] = bc.Platform;

            DateTime dTime = System.DateTime.Now;
            row["Date"] = dTime.ToShortDateString();
            row["Time"] = dTime.ToShortTimeString();
            ds.Tables[0].Rows.Add(row);

            FileStream fsWriteXml = new System.IO.FileStream(Server.MapPath(strXmlFileToLoad), System.IO.FileMode.Open, System.IO.FileAccess.Write, System.IO.FileShare.ReadWrite);
            ds.WriteXml(fsWriteXml, System.Data.XmlWriteMode.WriteSchema);
            fsWriteXml.Close();

            // Marks the session so later calls in it add no further rows.
            Session["counter"] = "Set";
        }

        DataRowCollection drc;
        drc = ds.Tables[0].Rows;

        int iCounterValue;
        iCounterValue = drc.Count;

        return iCounterValue.ToString();
    }  

    
	public void database_DGBind()
	{
        dt = clpub.getDatabases(dbcon, uid, psw, servername, "");
 
        int length=dt.Rows.Count;

        // Builds the id prefix, e.g. nIdx=3 gives ids "3.0", "3.1", and so on. With no nIdx in the
        // query string the ids become ".0", ".1", and so on.
        string nIdx = Request.QueryString["nIdx"] + ".";

        dt.Columns.Add(new DataColumn("dbId", System.Type.GetType("System.String")));

        for (int i = 0; i < length; i++)
        {
            dt.Rows[i]["dbId"] = nIdx + i;
        }

        // Marks the added dbId values as unchanged before binding.
        dt.AcceptChanges();

        database_info.DataSource = dt.DefaultView;

        database_info.AllowSorting = true; 

        database_info.GridLines = GridLines.None; 
        database_info.DataBind();
        // Example: 5 rows give 5*20+80 = 180.
        height = length * 20 + 80;
	}

    /// <summary>
    /// Uses the description unless it is blank after trimming, then falls back to the real name.
    /// Example: desc "", real "Sales", FCDB "Sales" gives "Sales(连接失败)".
    /// </summary>
    public string DBname(string dbndesc, string dbnreal)
    {
        string strName = "";

        if (dbndesc.Trim() == "")
        {
            strName = dbnreal;
        }
        else
        {
            strName = dbndesc;
        }

        if (failconDB != "" && failconDB != null && dbnreal.Equals(failconDB))
        {
            strName = strName + "(" + "连接失败" + ")";
        }

        return strName;
    }

    public void database_info_ItemDataBound(object sender, System.Web.UI.WebControls.DataGridItemEventArgs e)
    {
         // Only data rows are handled; header and footer rows keep their default rendering.
         if ((e.Item.ItemType == ListItemType.Item | e.Item.ItemType == ListItemType.AlternatingItem))
        {
            string SSV = ((System.Data.DataRowView)(e.Item.DataItem)).Row["ServerName"].ToString();
            string SDB = ((System.Data.DataRowView)(e.Item.DataItem)).Row["DataBaseName"].ToString();
            string SDBDesc = ((System.Data.DataRowView)(e.Item.DataItem)).Row["Description"].ToString();
            string dbId = ((System.Data.DataRowView)(e.Item.DataItem)).Row["dbId"].ToString();

            string strTbl = "<table width=\"284\" border=\"0\" cellspacing=\"0\" cellpadding=\"0\" height=100%>"
                + "<tr>"
                + "<td width=\"264\" height=\"1\" rowspan=\"3\" valign=\"top\">";

            strTbl = strTbl + "&nbsp;&nbsp;&nbsp;<img src=\"images/SERVER16.Gif\" width=\"16\" height=\"16\" align=\"absmiddle\">";
            // The query values are URL-encoded with the response's content encoding.
            System.Text.Encoding urlEnc = Response.ContentEncoding;
            string href = "misDataBase.aspx?SV=" + HttpUtility.UrlEncode(SSV, urlEnc)
                    + "&SVDesc=" + HttpUtility.UrlEncode(sv_desc, urlEnc)
                    + "&DB=" + HttpUtility.UrlEncode(SDB, urlEnc)
                    + "&DBDesc=" + HttpUtility.UrlEncode(SDBDesc, urlEnc);
            // The href and the sv/db/dbdesc attributes are attribute-encoded. The link text, from
            // DBname, is HTML-encoded.
            strTbl = strTbl + "&nbsp;"
                    + "<a href=\"" + HttpUtility.HtmlAttributeEncode(href) + "\""
                    + " sv=\"" + HttpUtility.HtmlAttributeEncode(SSV) + "\""
                    + " db=\"" + HttpUtility.HtmlAttributeEncode(SDB) + "\""
                    + " dbdesc=\"" + HttpUtility.HtmlAttributeEncode(SDBDesc) + "\""
                    + " target=\"_self\""
                    + " type=\"db\"" + ">" + HttpUtility.HtmlEncode(DBname(SDBDesc, SDB)) + "</a>";

            strTbl = strTbl + "<img src=\"images/fuwuin03_181.jpg\" width=\"264\" height=\"3\">";

            strTbl = strTbl + "</td></tr></table>";
            // The cell's text is replaced by the generated table markup.
            e.Item.Cells[0].Text = strTbl;
        }
    }

    /// <summary>
    /// Attaches the Load and ItemDataBound handlers before the base initialization runs.
    /// </summary>
    override protected void OnInit(EventArgs e)
    {
        InitializeComponent();
        base.OnInit(e);
    }

    private void InitializeComponent()
    {
        this.Load += new System.EventHandler(this.Page_Load);
        this.database_info.ItemDataBound += new System.Web.UI.WebControls.DataGridItemEventHandler(this.database_info_ItemDataBound);
    }
 
}
