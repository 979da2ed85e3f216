Partial Public Class Web_ActionPage

    '''<summary>
    '''Img 控件。
    '''</summary>
    Protected WithEvents Img As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''Label1 控件。
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''form1 控件。
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
