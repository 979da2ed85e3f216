Imports System.Web
Imports System.Web.UI

Public Class Web_Control_Login_2
    Inherits System.Web.UI.UserControl

    '外部设置绑定页面的div层和控件样式
    Public Divstyle As String = String.Empty
    Public InputStyle As String = String.Empty
    Public Codestyle As String = String.Empty

    Protected WithEvents username As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents password As System.Web.UI.WebControls.TextBox
    Protected WithEvents checkcode As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents ImgSubmit As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImgReset As System.Web.UI.WebControls.ImageButton

    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return DirectCast(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return DirectCast(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Marks every response as already expired and uncacheable, so the browser requests the login
    ''' form again rather than reusing a cached copy.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")

        Dim strTemp As String

        ' On a first request the login flag is cleared and the user name is pre-filled from the
        ' "login" cookie when it can be read.
        If Not Page.IsPostBack Then
            Session.Remove("logined")
            Try
                ' A missing cookie or value throws here, and so can a failed decryption; the empty
                ' Catch swallows it and leaves the user name blank.
                strTemp = Request.Cookies("login")("x1")
                strTemp = ClsPub.DecryptDES(strTemp, "KEY_HERE")
                If strTemp <> "" Then
                    ' The decrypted text is URL-decoded as GB2312 before it is shown.
                    username.Value = HttpUtility.UrlDecode(strTemp, System.Text.Encoding.GetEncoding("GB2312"))
                End If
            Catch
            End Try
        Else
            ' Convert.ToBoolean turns an absent session value into False. Once a submit has set
            ' the flag, the redirect turns the postback into a fresh GET, whose first-request
            ' branch clears the flag again.
            If Convert.ToBoolean(Session("logined")) Then
                Response.Redirect(Request.RawUrl)
            End If
        End If
    End Sub

    Private Sub ImgSubmit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgSubmit.Click
        Dim TheLogin As New ASClass.loginCls
        TheLogin.UserName = username.Value
        TheLogin.UserPsw = password.Text
        TheLogin.ChkCode = checkcode.Value
        TheLogin.RePsw = False
        ' The code check runs before the login call, and the session flag is set only after both
        ' return.
        TheLogin.ValidateCode()
        TheLogin.tologin2()
        Session("logined") = True
    End Sub

    ''' <summary>
    ''' The password box is not cleared.
    ''' </summary>
    Private Sub ImgReset_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgReset.Click
        username.Value = ""
        checkcode.Value = ""
    End Sub

End Class
