Option Strict On
Option Explicit On


Partial Public Class CardExt
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''KehuEdit 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents KehuEdit As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Tag As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Subject 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Subject As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''GeogId 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents GeogId As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Author 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Author As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Ztc 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Ztc As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FLH 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents FLH As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Des 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Des As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Key 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Key As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''MisTreeView1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents MisTreeView1 As Global.Control_MisTree_MisTreeView

    '''<summary>
    '''Filelist 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Filelist As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ADDF 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents ADDF As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''DELF 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents DELF As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Button23 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Button23 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TelFile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents TelFile As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''InFile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents InFile As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Addfile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Addfile As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''应用程序的已输入 Profile 属性。
    '''</summary>
    '''<remarks>
    '''自动生成的属性。
    '''</remarks>
    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''应用程序的已输入 ApplicationInstance 属性。
    '''</summary>
    '''<remarks>
    '''自动生成的属性。
    '''</remarks>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
