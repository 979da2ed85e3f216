using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Web.UI.WebControls;

/// <summary>
/// MisFrame/MisDataBase.aspx?SV=&amp;DB=&amp;SVDesc=&amp;DBDesc= (written): database DB of server SV and its top categories, each
/// linking to its list (../File/Filelist.aspx). RightPage.aspx transfers the tree's database node (Id 0) here; 044 links
/// each database, 027, 131 and 163 go back up to it, 041 makes it the right frame's first page.
/// </summary>
public partial class MisFrame_MisDataBase : System.Web.UI.Page
{
    protected DataGrid category_info;
    public string sv;
    public string db;
    public string sv_desc;
    public string db_desc;

    private void Page_Load(object sender, System.EventArgs e)
    {
        ClsPub clpub = new ClsPub();
        sv = Request.QueryString["SV"];
        db = Request.QueryString["DB"];
        sv_desc = String.IsNullOrEmpty(Request.QueryString["SVDesc"]) ? sv : Request.QueryString["SVDesc"];
        // The description as the session's database keeps it (027 and 163 send theirs in GB2312); else the one sent, else its name.
        SqlConnection dbcon = clpub.Getcn(ClsPub.curSV, ClsPub.curDB);
        try
        {
            DataTable dt = clpub.getDatabases(dbcon, ClsPub.OperationUid, ClsPub.Password, sv, db);
            db_desc = dt.Rows.Count > 0 ? dt.Rows[0]["Description"].ToString() : "";
            if (db_desc == "") db_desc = String.IsNullOrEmpty(Request.QueryString["DBDesc"]) ? db : Request.QueryString["DBDesc"];
        }
        finally
        {
            dbcon.Close();
        }
        dbcon = clpub.Getcn(sv, db);
        // No connection: the server's overview, which marks the database 连接失败 (044 reads FCDB).
        if (dbcon == null) Response.Redirect("MisServer.aspx?SV=" + HttpUtility.UrlEncode(sv) + "&SVDesc=" + HttpUtility.UrlEncode(sv_desc) + "&FCDB=" + HttpUtility.UrlEncode(db));
        try
        {
            DataTable cats = clpub.getCategory(dbcon, clpub.getDBUID(dbcon, ClsPub.curName, ClsPub.Password), ClsPub.Password, 0, 0);
            category_info.DataSource = new DataView(cats, "Suffix like '#*' and Suffix<>'#OTHERFIELDTEMPLATE'", "", DataViewRowState.CurrentRows);
            category_info.DataBind();
        }
        finally
        {
            dbcon.Close();
        }
    }

    public void category_info_ItemDataBound(object sender, DataGridItemEventArgs e)
    {
        if (e.Item.ItemType == ListItemType.Item || e.Item.ItemType == ListItemType.AlternatingItem)
        {
            DataRow row = ((DataRowView)e.Item.DataItem).Row;
            System.Text.Encoding urlEnc = Response.ContentEncoding;
            string href = "../File/Filelist.aspx?SV=" + HttpUtility.UrlEncode(sv, urlEnc) + "&DB=" + HttpUtility.UrlEncode(db, urlEnc) + "&CID=" + row["ID"];
            e.Item.Cells[0].Text = "<a href=\"" + HttpUtility.HtmlAttributeEncode(href) + "\" id=\"" + row["ID"] + "\" target=\"_self\">"
                + HttpUtility.HtmlEncode(row["Subject"].ToString()) + "</a>";
        }
    }

    override protected void OnInit(EventArgs e)
    {
        this.Load += new System.EventHandler(this.Page_Load);
        this.category_info.ItemDataBound += new DataGridItemEventHandler(this.category_info_ItemDataBound);
        base.OnInit(e);
    }
}
