Partial Public Class soacsharp_ExcelEdit

    '''<summary>
    '''Head1 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告位置至檔案的設計工具檔案。
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''form1 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告位置至檔案的設計工具檔案。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
