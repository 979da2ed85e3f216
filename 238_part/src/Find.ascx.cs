// Written from its callers: Forum_Head's search box (Forum/Find.ascx). The key typed is kept in the
// session as "Key", which Forum_SubMain.aspx searches the forum (gBbsID) for when it has no CID.
using System;
using System.Web.UI.HtmlControls;

public partial class Find : System.Web.UI.UserControl
{
    protected HtmlInputText Key;
    protected HtmlInputButton Search;

    protected override void OnInit(EventArgs e)
    {
        base.OnInit(e);
        Search.ServerClick += Search_ServerClick;
    }

    private void Search_ServerClick(object sender, EventArgs e)
    {
        Session["Key"] = Key.Value;
        Response.Redirect("Forum_SubMain.aspx?SV=" + ClsPub.SV + "&DB=" + ClsPub.DB);
    }
}
