''' <summary>
''' Shows an error message chosen by the numeric err query value, and its button sends the user
''' either to login.aspx or back to the page that linked here. Page_Load picks the message into meg
''' for the markup and, on the first request, stores the referrer path in view state. Button2_Click
''' rereads the code on postback and redirects, with BackUrl falling back to login.aspx when no
''' referrer was stored.
''' </summary>
Class errm
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Message text for the markup; it stays Nothing for codes outside 1 to 10.
    ''' </summary>
    Protected meg As String
    Protected err As Int16

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A missing err parameter converts to 0, which matches no case, so no message is set.
        err = Request.QueryString("err")
        ' The referrer of the first request is the page to go back to; a postback's referrer is this page.
        If Not IsPostBack AndAlso Request.UrlReferrer IsNot Nothing Then
            ViewState("back") = Request.UrlReferrer.AbsolutePath
        End If
        Select Case err
            Case 1
                meg = "无法在数据库中读取到该项!<br>可能你没有权限察看该项,或该项以被删除"
            Case 2
                meg = "你尚未设置论坛目录!<br>请选择一个目录右键点击设为论坛目录!"
            Case 3
                meg = "与数据库的连接丢失"
            Case 4
                meg = "服务器被重置,或登录信息过期!<br>请用户重新登录"
            Case 5
                meg = "没有可供借阅的份数，请选择文件属性份数清单增加份数"
            Case 6
                meg = "没有为该选项设定目录或者该目录已被删除。"
            Case 7
                meg = "数据库设置错误"
            Case 8
                meg = "用户名或密码错误"
            Case 9
                meg = "验证码错误"
            Case 10
                meg = "会话过期"

        End Select
    End Sub
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        ' Read again because fields are not kept between requests, while the query string survives
        ' the postback.
        err = Request.QueryString("err")
        ' Codes 3, 4 and 7 to 10 go to the sign-in page; codes 1, 2, 5 and 6 return to the
        ' referring page.
        Select Case err
            Case 1
                Response.Redirect(BackUrl())
            Case 2
                Response.Redirect(BackUrl())
            Case 3
                Response.Redirect("login.aspx")
            Case 4
                Response.Redirect("login.aspx")
            Case 5
                Response.Redirect(BackUrl())
            Case 6
                Response.Redirect(BackUrl())
            Case 7
                Response.Redirect("login.aspx")
            Case 8
                Response.Redirect("login.aspx")
            Case 9
                Response.Redirect("login.aspx")
            Case 10
                Response.Redirect("login.aspx")
        End Select
    End Sub

    Private Function BackUrl() As String
        Dim back As Object = ViewState("back")
        ' Nothing is stored when the first request had no referrer, for example when the URL was
        ' typed directly.
        If back Is Nothing Then Return "login.aspx"
        Return CStr(back)
    End Function
End Class
