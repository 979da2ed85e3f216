// Designer half of TWInfoManagement_investmentOpr: the controls the code uses
public partial class TWInfoManagement_investmentOpr
{
    protected global::System.Web.UI.HtmlControls.HtmlInputHidden hid_Seq;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_TzXM;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_TzDate;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_TzJe1;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_TzJe2;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_TzJe3;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_TzJe4;
    protected global::System.Web.UI.HtmlControls.HtmlTextArea txt_desc;
    protected global::System.Web.UI.HtmlControls.HtmlSelect sel_TzDW;
    protected global::System.Web.UI.WebControls.Button Button3;
    protected global::System.Web.UI.HtmlControls.HtmlInputButton but_updEntrance;
    protected global::System.Web.UI.HtmlControls.HtmlForm form1;
}
