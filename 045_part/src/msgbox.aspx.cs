/// <summary>
/// Builds a small prompt box from the query string. Page_Load shows the title row unless action is
/// askchat, and writes the decoded scn value into cn. For the four ask actions, ShowChatRequest
/// sets the chat-request text and wires both buttons to client scripts.
/// </summary>
public class ChatNew_msgbox : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState {
    
    protected System.Web.UI.HtmlControls.HtmlTableRow tr_tit;
    
    protected System.Web.UI.HtmlControls.HtmlGenericControl cn;
    
    protected System.Web.UI.HtmlControls.HtmlGenericControl at;
    
    protected System.Web.UI.HtmlControls.HtmlInputButton ok;
    
    protected System.Web.UI.HtmlControls.HtmlInputButton cancel;
    
    protected System.Web.UI.HtmlControls.HtmlForm form1;
    
    protected System.Web.Profile.DefaultProfile Profile {
        get {
            return ((System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }
    
    protected ASP.global_asax ApplicationInstance {
        get {
            return ((ASP.global_asax)(this.Context.ApplicationInstance));
        }
    }

    protected void Page_Load(object sender, System.EventArgs e) {
        string action = Request.QueryString["action"];
        if (action != "askchat") {
            // An empty display value clears the inline setting, so the row takes its stylesheet or
            // default display.
            tr_tit.Style.Add("display", "");
        }
        // InnerText HTML-encodes the decoded name, so it shows as plain text.
        cn.InnerText = System.Web.HttpUtility.UrlDecode(Request.QueryString["scn"]);

        // Any other or missing action leaves the message and buttons as the markup defines them.
        switch (action) {
            case "askchat":
                ShowChatRequest("acceptChatPerson()", "refuseChatPerson()");
                break;
            case "askol":
                ShowChatRequest("acceptChatol()", "refuseChatol()");
                break;
            case "askxs":
                ShowChatRequest("acceptChatws_xs()", "refuseChatws_xs()");
                break;
            case "askjs":
                ShowChatRequest("acceptChatws_js()", "refuseChatws_js()");
                break;
        }
    }

    /// <summary>
    /// Both arguments go into onclick, so they must be JavaScript calls to functions defined on the
    /// client page.
    /// </summary>
    private void ShowChatRequest(string acceptScript, string refuseScript) {
        at.InnerText = "请求与你交谈！";
        ok.Style.Add("visibility", "visible");
        ok.Value = "接受";
        ok.Attributes.Add("onclick", acceptScript);
        cancel.Style.Add("visibility", "visible");
        cancel.Value = "拒绝";
        cancel.Attributes.Add("onclick", refuseScript);
    }
}
