Partial Public Class File_ToArcBox
    
    '''<summary>
    '''Button1 控制项。
    '''</summary>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''Form1 控制项。
    '''</summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
