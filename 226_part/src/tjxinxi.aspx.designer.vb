Option Strict On
Option Explicit On


Partial Public Class Property_tjxinxi

    '''<summary>
    '''Subject 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents Subject As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CategoryCounts 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents CategoryCounts As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FileCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents FileCount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CategoryCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents CategoryCount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Pages 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents Pages As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FolderCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents FolderCount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Size 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents Size As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ArchiveCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents ArchiveCount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TDdv 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents TDdv As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''Label1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RadioButton1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents RadioButton1 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''RadioButton2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents RadioButton2 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''DataGrid1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''RadioButton3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents RadioButton3 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''RadioButton4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents RadioButton4 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''RadioButton5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents RadioButton5 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Text2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents Text2 As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Text3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents Text3 As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''TextBox1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Button1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''osForm 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它以将字段声明移到设计器文件。
    '''</remarks>
    Protected WithEvents osForm As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile 属性。
    '''</summary>
    '''<remarks>
    '''自动生成的属性。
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
    '''自动生成的属性。
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
