Option Strict On
Option Explicit On


Partial Public Class TWInfoManagement_Print_TaiBanRpt002

    '''<summary>
    '''LabFileDate1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents LabFileDate1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''td01 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents td01 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''td02 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents td02 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''td03 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents td03 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''td04 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents td04 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''td05 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents td05 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''td06 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents td06 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''td07 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents td07 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''td08 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents td08 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''td09 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents td09 As Global.System.Web.UI.HtmlControls.HtmlTableCell

End Class
