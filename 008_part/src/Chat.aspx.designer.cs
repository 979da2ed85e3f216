public partial class ChatNew_Chat
{
    protected HtmlEdit_EditControl EditControl1;
    protected System.Web.UI.HtmlControls.HtmlGenericControl opmnews;
    protected System.Web.UI.HtmlControls.HtmlGenericControl roomnews;
    protected System.Web.UI.HtmlControls.HtmlGenericControl RoomName;
    protected System.Web.UI.HtmlControls.HtmlGenericControl chatbuffer;
    protected System.Web.UI.HtmlControls.HtmlGenericControl chatpane;
    protected System.Web.UI.HtmlControls.HtmlGenericControl userlist;
    protected System.Web.UI.HtmlControls.HtmlGenericControl userpane;
}
