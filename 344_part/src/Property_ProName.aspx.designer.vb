Partial Public Class Property_ProName

    '''<summary>
    '''tTab 控件。
    '''</summary>
    Protected WithEvents tTab As Global.System.Web.UI.WebControls.Table

    '''<summary>
    '''Rb1 控件。
    '''</summary>
    Protected WithEvents Rb1 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Rb2 控件。
    '''</summary>
    Protected WithEvents Rb2 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Rb3 控件。
    '''</summary>
    Protected WithEvents Rb3 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Rb4 控件。
    '''</summary>
    Protected WithEvents Rb4 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''butSubmit 控件。
    '''</summary>
    Protected WithEvents butSubmit As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''FrmProN 控件。
    '''</summary>
    Protected WithEvents FrmProN As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
