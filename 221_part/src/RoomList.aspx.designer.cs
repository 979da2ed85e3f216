public partial class chatNew_RoomList
{
    protected System.Web.UI.HtmlControls.HtmlHead Head1;

    protected System.Web.UI.HtmlControls.HtmlGenericControl roomlist;

    protected System.Web.UI.HtmlControls.HtmlInputButton add;

    protected System.Web.UI.HtmlControls.HtmlForm form1;
}
