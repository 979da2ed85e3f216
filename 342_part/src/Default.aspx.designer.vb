Option Strict On
Option Explicit On



Partial Public Class Control_UserTree_Default

    '''<summary>
    '''控制项 UserGTree1。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計器檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents UserGTree1 As Global.Control_UserTree_UserGTree

    '''<summary>
    '''控制項 UserGTree2。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計器檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents UserGTree2 As Global.Control_UserTree_UserGTree

    '''<summary>
    '''控制項 UserTree1。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計器檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents UserTree1 As Global.Control_UserTree_UserTree

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計器檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
