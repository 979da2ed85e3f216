Option Strict On
Option Explicit On


Partial Public Class Control_UserTree_CatUserTree

    '''<summary>
    '''GTreeSpan 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents GTreeSpan As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''UserDiv 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents UserDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''allTree 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents allTree As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''FindText 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents FindText As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Find 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Find As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''FindDiv 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents FindDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl
End Class
