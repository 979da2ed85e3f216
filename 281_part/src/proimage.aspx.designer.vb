Partial Public Class Property_ProImage

    '''<summary>
    '''Image1 控件。
    '''</summary>
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Aclick 控件。
    '''</summary>
    Protected WithEvents Aclick As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''tfile 控件。
    '''</summary>
    Protected WithEvents tfile As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''TD_Img 控件。
    '''</summary>
    Protected WithEvents TD_Img As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''LabSuffix 控件。
    '''</summary>
    Protected WithEvents LabSuffix As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabSize 控件。
    '''</summary>
    Protected WithEvents LabSize As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''XType 控件。
    '''</summary>
    Protected WithEvents XType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Profile 属性。
    '''</summary>
    Protected ReadOnly Property [Profile]() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance 属性。
    '''</summary>
    Protected ReadOnly Property [ApplicationInstance]() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
