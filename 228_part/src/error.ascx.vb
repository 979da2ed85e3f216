' Shows the error message picked by the numeric "err" query-string value, writing it into Meg when
' the control loads.
Partial Class Web_Control_Error
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Non-numeric text makes CShort throw; numbers outside 1 to 10 match no case and leave
        ' Meg's text unchanged.
        Select Case CShort(Request.QueryString("err"))
            Case 1
                ' The embedded <br> tags need Meg to output its text as markup to show line
                ' breaks.
                Meg.Text = "无法在数据库中读取到该项!<br>可能你没有权限察看该项,或该项以被删除"
            Case 2
                Meg.Text = "你尚未设置论坛目录!<br>请选择一个目录右键点击设为论坛目录!"
            Case 3
                Meg.Text = "与数据库的连接丢失"
            Case 4
                Meg.Text = "服务器被重置,或登录信息过期!<br>请用户重新登录"
            Case 5
                Meg.Text = "没有可供借阅的份数，请选择文件属性份数清单增加份数"
            Case 6
                Meg.Text = "没有为该选项设定目录或者该目录已被删除。"
            Case 7
                Meg.Text = "数据库设置错误"
            Case 8
                Meg.Text = "用户名或密码错误"
            Case 9
                Meg.Text = "验证码错误"
            Case 10
                Meg.Text = "会话过期"
        End Select
    End Sub
End Class
