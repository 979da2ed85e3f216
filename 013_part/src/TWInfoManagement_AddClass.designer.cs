// Designer half of TWInfoManagement_AddClass: the controls the code uses, as 024 declares its own
public partial class TWInfoManagement_AddClass
{
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_subject;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_tag;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_desc;
    protected global::System.Web.UI.WebControls.Button Button3;
    protected global::System.Web.UI.HtmlControls.HtmlInputButton but_updEntrance;
    protected global::System.Web.UI.HtmlControls.HtmlForm form1;
}
