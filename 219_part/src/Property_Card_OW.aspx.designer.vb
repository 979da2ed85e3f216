Option Strict On
Option Explicit On


Partial Public Class Property_Card_OW

    '''<summary>
    '''IFMW 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请先将它的声明从设计器文件移到代码后置文件。
    '''</remarks>
    Protected WithEvents IFMW As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''TDItem 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请先将它的声明从设计器文件移到代码后置文件。
    '''</remarks>
    Protected WithEvents TDItem As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''AEdit 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请先将它的声明从设计器文件移到代码后置文件。
    '''</remarks>
    Protected WithEvents AEdit As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Form_OW 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请先将它的声明从设计器文件移到代码后置文件。
    '''</remarks>
    Protected WithEvents Form_OW As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
