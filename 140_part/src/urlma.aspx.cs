/*
 * On a button click, the page shows the URL's str query value, HTML-encoded, in a label; the page
 * load does nothing, and the marker interface gives the page session state.
 */
using System;

public class Text_UrlMa : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    protected System.Web.UI.WebControls.Label Label1;
    protected System.Web.UI.HtmlControls.HtmlTextArea TextArea1;
    protected System.Web.UI.WebControls.Button Button1;
    protected System.Web.UI.HtmlControls.HtmlForm form1;
    
    protected new System.Web.Profile.DefaultProfile Profile => (System.Web.Profile.DefaultProfile)(object)this.Context.Profile;
    protected new ASP.global_asax ApplicationInstance => (ASP.global_asax)(object)this.Context.ApplicationInstance;
    
    protected void Page_Load(object sender, EventArgs e)
    {
    }

    protected void Button1_Click(object sender, EventArgs e)
    {
        // The value comes from the URL query string, not from the posted text area, so a query
        // value that was already on the URL survives the postback; encoding makes < and & show as
        // literal text.
        Label1.Text = Server.HtmlEncode(Request.QueryString["str"]);
    }
}
