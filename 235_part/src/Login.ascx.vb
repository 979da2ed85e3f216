Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Public Class Web_Control_Login
    Inherits System.Web.UI.UserControl
    Protected WithEvents username As HtmlInputText
    Protected WithEvents password As TextBox
    Protected WithEvents checkcode As HtmlInputText
    Protected WithEvents ImgSubmit As ImageButton
    ''' <summary>
    ''' These three fields are empty by default and public, so the containing page can assign them.
    ''' </summary>
    Public Divstyle As String = String.Empty
    Public InputStyle As String = String.Empty
    Public Codestyle As String = String.Empty


    ''' <summary>
    ''' On first load only, prefills the username from the "login" cookie's "x1" value after DES
    ''' decryption and GB2312 URL-decoding; a missing cookie or failed decryption is swallowed by
    ''' the empty Catch, leaving the field blank.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.Page.IsPostBack = False Then
            Try
                Dim savedName As String
                savedName = Request.Cookies("login")("x1") : savedName = ClsPub.DecryptDES(savedName, "KEY-HERE") : savedName = Web.HttpUtility.UrlDecode(savedName, System.Text.Encoding.GetEncoding("GB2312"))
                ' An empty decoded name leaves the field as it was.
                If savedName <> "" Then
                    Me.username.Value = savedName
                End If
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Copies the three form values into a new loginCls, then calls ValidateCode before tologin2,
    ''' in that order.
    ''' </summary>
    Private Sub ImgSubmit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgSubmit.Click
        Dim mylogin As ASClass.loginCls
        mylogin = New ASClass.loginCls
        mylogin.UserName = Me.username.Value
        mylogin.UserPsw = Me.password.Text
        mylogin.ChkCode = Me.checkcode.Value
        mylogin.ValidateCode()
        mylogin.tologin2()
    End Sub

End Class
