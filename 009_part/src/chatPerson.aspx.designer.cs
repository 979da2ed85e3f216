public partial class ChatNew_chatPerson
{
    protected HtmlEdit_EditControl EditControl1;
    protected System.Web.UI.HtmlControls.HtmlGenericControl RoomName;
    protected System.Web.UI.HtmlControls.HtmlGenericControl TargetName;
    protected System.Web.UI.HtmlControls.HtmlGenericControl chatbuffer_ps;
    protected System.Web.UI.HtmlControls.HtmlGenericControl chatpane_ps;
}
