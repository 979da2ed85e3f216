// Designer half of TWInfoManagement_CompatriotInfo: the controls the code uses, as 024 declares its own
public partial class TWInfoManagement_CompatriotInfo
{
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_subject;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_fileDate;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_tag;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_author;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_geogID;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_ZTC;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_FLH;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_MPNum;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_email;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_lastAddress;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_nowAddress;
    protected global::System.Web.UI.HtmlControls.HtmlInputText txt_comeFSDate;
    protected global::System.Web.UI.WebControls.Button Button3;
    protected global::System.Web.UI.HtmlControls.HtmlInputButton but_updEntrance;
    protected global::System.Web.UI.HtmlControls.HtmlForm form1;
}
