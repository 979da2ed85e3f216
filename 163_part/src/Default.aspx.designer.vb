Option Strict On
Option Explicit On


Partial Public Class PublicFile_Default

    '''<summary>
    '''LoginMeg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LoginMeg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TitleDiv control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TitleDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''KeyWord control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents KeyWord As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''path control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents path As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RecordCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RecordCount As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''AddFlag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddFlag As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''js control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents js As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MisTreeView1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MisTreeView1 As Global.Control_MisTree_MisTreeView

    '''<summary>
    '''AjaxFileList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AjaxFileList As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
