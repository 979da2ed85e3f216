public partial class CheckCard_Check {
    protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtMACAddr;
    protected global::System.Web.UI.WebControls.Label JavaScript;
}
