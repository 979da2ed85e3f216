public partial class CheckCard_CheckLeave {
    protected global::System.Web.UI.HtmlControls.HtmlSelect Select1;
    protected global::System.Web.UI.HtmlControls.HtmlInputText Text1;
    protected global::System.Web.UI.WebControls.DataGrid DataGrid1;
}
