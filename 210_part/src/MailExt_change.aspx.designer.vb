Option Strict On
Option Explicit On


Partial Public Class ProcessMail_MailExt_change

    '''<summary>
    '''Subjecttext 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修正: 将欄位宣告從 Friend 修改到 Protected。
    '''</remarks>
    Protected WithEvents [Subjecttext] As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Fdatetext 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修正: 将欄位宣告從 Friend 修改到 Protected。
    '''</remarks>
    Protected WithEvents [Fdatetext] As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''file 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修正: 将欄位宣告從 Friend 修改到 Protected。
    '''</remarks>
    Protected WithEvents [file] As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''Button1 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修正: 将欄位宣告從 Friend 修改到 Protected。
    '''</remarks>
    Protected WithEvents [Button1] As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''form1 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修正: 将欄位宣告從 Friend 修改到 Protected。
    '''</remarks>
    Protected WithEvents [form1] As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
