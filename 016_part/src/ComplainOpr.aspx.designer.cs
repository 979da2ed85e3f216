// Designer half of TWInfoManagement_ComplainOpr: the controls the code uses
public partial class TWInfoManagement_ComplainOpr
{
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_subject;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_GeogID;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_author;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_FLH;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_ZTC;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_fileDate;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_caseCloseDate;
    protected global::System.Web.UI.HtmlControls.HtmlTextArea ta_caseCause;
    protected global::System.Web.UI.HtmlControls.HtmlTextArea ta_leaderBPS;
    protected global::System.Web.UI.HtmlControls.HtmlTextArea ta_transactProcess;
    protected global::System.Web.UI.HtmlControls.HtmlTextArea ta_transactResult;
    protected global::System.Web.UI.HtmlControls.HtmlTextArea ta_leaderJPS;
    protected global::System.Web.UI.WebControls.Button Button4;
    protected global::System.Web.UI.HtmlControls.HtmlInputButton but_RUpdEntrance;
    protected global::System.Web.UI.HtmlControls.HtmlInputButton but_EUpdEntrance;
    protected global::System.Web.UI.HtmlControls.HtmlInputButton but_TUpdEntrance;
    protected global::System.Web.UI.HtmlControls.HtmlForm form1;
}
