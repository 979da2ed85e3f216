/*
 * Shows the messages of the chat room numbered by the Mid query value in a paged grid, binding on
 * every load and rebinding on page change.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Chat.ChatCls;

public partial class Chat_MessageList : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        // A missing Mid converts to 0; a non-numeric one throws.
        int roomnumber = Convert.ToInt32(Request.QueryString["Mid"]);

        DBBox db = DBBox.GetInstance();
        db.GetAChatRoom(roomnumber);

        GridView1.DataSource = db.GetAllMessage(roomnumber);
        GridView1.DataBind();
    }

    protected override void OnInit(EventArgs e)
    {
        InitializeComponent();
        base.OnInit(e);
    }

    private void InitializeComponent()
    {
        this.Load += new EventHandler(Page_Load);
    }

    protected void GridView1_PageIndexChanging(object sender, GridViewPageEventArgs e)
    {
        int roomnumber = Convert.ToInt32(Request.QueryString["Mid"]);
        DBBox db = DBBox.GetInstance();

        // Set the index before DataBind so the grid shows that page of the refetched list.
        GridView1.PageIndex = e.NewPageIndex;
        GridView1.DataSource = db.GetAllMessage(roomnumber);
        GridView1.DataBind();
    }
}
