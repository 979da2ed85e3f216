/*
 * On load, configures the page's user-tree control with a click script that carries the UserUID
 * from a new UserConn instance, plus fixed tip, check-mode and height settings.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using GARRAVEX;
using GARRAVEX.UserConn;

public partial class ChatNew_roomlist_online : System.Web.UI.Page
{
    protected Control_UserTree_UserTree_chat UserGTree_chat1;
    protected HtmlForm form1;
    public int uid;
    protected void Page_Load(object sender, EventArgs e)
    {
        UserConn dc = new UserConn();
        this.uid = dc.UserUID;
        // The uid is concatenated into script text, so a UserUID of 42 yields chat_ol(obj,42).
        this.UserGTree_chat1._Onclick = "chat_ol(obj," + uid + ")";
        this.UserGTree_chat1._GroupNullTip = "该组暂无在线用户";
        this.UserGTree_chat1._CheckUser = "ol";
        this.UserGTree_chat1._InnerHeight = 290;
    }
}
