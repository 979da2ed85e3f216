Option Strict On
Option Explicit On


Partial Public Class Property_Card_Of_SetRight

    '''<summary>
    '''txtFind control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFind As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''butFind control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents butFind As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SelChoseUser control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SelChoseUser As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''butAddItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents butAddItem As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''butDelItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents butDelItem As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SelHasRight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SelHasRight As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''CBox1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CBox1 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CBox2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CBox2 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CBox3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CBox3 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CBox4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CBox4 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''td_Check control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents td_Check As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''UpVal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''FormOt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FormOt As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
