// Designer half of TWInfoManagement_investment: the control the code uses
public partial class TWInfoManagement_investment
{
    protected global::System.Web.UI.HtmlControls.HtmlGenericControl span_opr;
}
