public partial class Chat_roommember
{
    protected System.Web.UI.HtmlControls.HtmlInputButton but_add;
    protected System.Web.UI.HtmlControls.HtmlInputButton but_del;
    protected System.Web.UI.HtmlControls.HtmlGenericControl span_mail;
    protected System.Web.UI.HtmlControls.HtmlGenericControl span_prompt;
    protected System.Web.UI.HtmlControls.HtmlGenericControl div_members;
    protected System.Web.UI.HtmlControls.HtmlTableCell td_members;
    protected System.Web.UI.HtmlControls.HtmlInputButton but_mail;
    protected System.Web.UI.HtmlControls.HtmlInputButton but_prompt;
    protected System.Web.UI.HtmlControls.HtmlTableCell td_confirm;
    protected System.Web.UI.HtmlControls.HtmlForm from1;
}
