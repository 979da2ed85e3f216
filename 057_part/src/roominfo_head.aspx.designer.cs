public partial class ChatNew_roominfo_head
{
    protected System.Web.UI.HtmlControls.HtmlGenericControl span_rn;
    protected System.Web.UI.HtmlControls.HtmlGenericControl span_del;
    protected System.Web.UI.HtmlControls.HtmlGenericControl div_members;
    protected System.Web.UI.HtmlControls.HtmlGenericControl div_css;
    protected System.Web.UI.HtmlControls.HtmlAnchor a_roomrecord;
    protected System.Web.UI.HtmlControls.HtmlTableCell td_opr;
}
