Partial Public Class QKSystem_PerSonDateInfo

    '''<summary>
    '''DataGrid1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要修改的话，请将声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''Hour 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要修改的话，请将声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Hour As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Des 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要修改的话，请将声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Des As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要修改的话，请将声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile 属性。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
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
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
