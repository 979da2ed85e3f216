Option Strict On
Option Explicit On


Partial Public Class Property_Card_TZH

    '''<summary>
    '''Table1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Table1 As Global.System.Web.UI.WebControls.Table

    '''<summary>
    '''FirstName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents FirstName As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''FormBZ 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents FormBZ As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
