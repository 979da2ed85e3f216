Option Strict On
Option Explicit On


Partial Public Class Property_Card_ZW

    '''<summary>
    '''IFTEXTAREA 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改前请将声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents IFTEXTAREA As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''POSTIL 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改前请将声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents POSTIL As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''TDLow 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改前请将声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TDLow As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''FormZW 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改前请将声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents FormZW As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile 属性。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance 属性。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
