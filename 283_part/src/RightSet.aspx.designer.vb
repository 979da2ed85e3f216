Partial Public Class UserManger_RightSet
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''lbl_Path 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents lbl_Path As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Role_Selb 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Role_Selb As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''SecC_Selb 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents SecC_Selb As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''UserTree1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UserTree1 As Global.Control_UserTree_UserTree

    '''<summary>
    '''Button1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Button1 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Button2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Button2 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''UsrId 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UsrId As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''RightCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RightCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''UserGTree2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UserGTree2 As Global.Control_UserTree_UserGTree

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile 属性。
    '''</summary>
    '''<remarks>
    '''自动生成的属性。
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
    '''自动生成的属性。
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
