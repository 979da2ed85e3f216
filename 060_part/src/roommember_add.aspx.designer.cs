public partial class ChatNew_Default2
{
    protected System.Web.UI.HtmlControls.HtmlInputHidden CName;
    protected System.Web.UI.HtmlControls.HtmlInputHidden UsrId;
    protected Control_UserTree_UserTree_chat UserGTree_chat1;
    protected System.Web.UI.HtmlControls.HtmlInputButton Button1;
    protected System.Web.UI.HtmlControls.HtmlForm form1;
}
