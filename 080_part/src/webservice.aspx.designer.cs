public partial class ChatNew_WebServiceEntrance
{
    protected global::System.Web.UI.HtmlControls.HtmlInputHidden anyoneid;
    protected global::System.Web.UI.HtmlControls.HtmlGenericControl ollist;
    protected global::System.Web.UI.HtmlControls.HtmlGenericControl wstype;
    protected global::System.Web.UI.HtmlControls.HtmlGenericControl div_tit;
    protected global::System.Web.UI.HtmlControls.HtmlGenericControl div_xs;
    protected global::System.Web.UI.HtmlControls.HtmlGenericControl div_js;
}
