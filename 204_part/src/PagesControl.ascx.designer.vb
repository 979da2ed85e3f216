Option Strict On
Option Explicit On

Partial Public Class PropertyTest_PagesControl

    '''<summary>
    '''BarGru 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BarGru As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''nPageInde 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nPageInde As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Go 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Go As Global.System.Web.UI.WebControls.LinkButton
End Class
