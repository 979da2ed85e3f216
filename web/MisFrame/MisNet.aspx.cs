using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Web.UI.WebControls;

/// <summary>
/// MisFrame/MisNet.aspx, the network's overview (written): the servers of the network (252's AddServer, this one among
/// them), each linking to 044's server overview. RightPage.aspx transfers the tree's 整个网络 (Id -2) here; 252 opens it
/// after a server is added.
/// </summary>
public partial class MisFrame_MisNet : System.Web.UI.Page
{
    protected DataGrid server_info;
    public string net_desc;

    private void Page_Load(object sender, System.EventArgs e)
    {
        ClsPub clpub = new ClsPub();
        SqlConnection dbcon = clpub.Getcn(ClsPub.curSV, ClsPub.curDB);
        try
        {
            net_desc = clpub.getNetDesc(dbcon);
            if (net_desc == "") net_desc = "整个网络";
            server_info.DataSource = clpub.getServers(dbcon, ClsPub.OperationUid, ClsPub.Password, ClsPub.curSV, "").DefaultView;
            server_info.DataBind();
        }
        finally
        {
            dbcon.Close();
        }
    }

    public void server_info_ItemDataBound(object sender, DataGridItemEventArgs e)
    {
        if (e.Item.ItemType == ListItemType.Item || e.Item.ItemType == ListItemType.AlternatingItem)
        {
            DataRow row = ((DataRowView)e.Item.DataItem).Row;
            string sv = row["Name"].ToString();
            string desc = row["Description"].ToString() == "" ? sv : row["Description"].ToString();
            System.Text.Encoding urlEnc = Response.ContentEncoding;
            string href = "MisServer.aspx?SV=" + HttpUtility.UrlEncode(sv, urlEnc) + "&SVDesc=" + HttpUtility.UrlEncode(desc, urlEnc);
            e.Item.Cells[0].Text = "<a href=\"" + HttpUtility.HtmlAttributeEncode(href) + "\" sv=\"" + HttpUtility.HtmlAttributeEncode(sv)
                + "\" target=\"_self\" type=\"sv\">" + HttpUtility.HtmlEncode(desc) + "</a>";
        }
    }

    override protected void OnInit(EventArgs e)
    {
        this.Load += new System.EventHandler(this.Page_Load);
        this.server_info.ItemDataBound += new DataGridItemEventHandler(this.server_info_ItemDataBound);
        base.OnInit(e);
    }
}
