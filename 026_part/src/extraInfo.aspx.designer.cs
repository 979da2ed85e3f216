#pragma warning disable 1591
#pragma warning disable 436

/// <summary>
/// _TWInfoManagement_PropertyList_extraInfo_aspx 的類別。
/// </summary>
public partial class TWInfoManagement_PropertyList_extraInfo : global::System.Web.UI.Page, global::System.Web.SessionState.IRequiresSessionState {
    
    /// <summary>
    /// Head1 控制項。
    /// </summary>
    /// <remarks>
    /// 自動產生的欄位。
    /// 若要進行修改，請將欄位宣告從 Designer 檔案移到程式碼後置檔。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlHead Head1;
    
    /// <summary>
    /// span_opr 控制項。
    /// </summary>
    /// <remarks>
    /// 自動產生的欄位。
    /// 若要進行修改，請將欄位宣告從 Designer 檔案移到程式碼後置檔。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlGenericControl span_opr;
    
    /// <summary>
    /// PropertyList1 控制項。
    /// </summary>
    /// <remarks>
    /// 自動產生的欄位。
    /// 若要進行修改，請將欄位宣告從 Designer 檔案移到程式碼後置檔。
    /// </remarks>
    protected global::TWInfoManagement_PropertyList_PropertyList PropertyList1;
    
    /// <summary>
    /// form1 控制項。
    /// </summary>
    /// <remarks>
    /// 自動產生的欄位。
    /// 若要進行修改，請將欄位宣告從 Designer 檔案移到程式碼後置檔。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlForm form1;
}
