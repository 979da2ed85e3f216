Imports System.Web

Partial Public Class Client_Management_CMSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Stops browser and proxy caching so each visit reruns Page_Load: the absolute expiry is set
    ''' one second in the past and Expires to zero.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    Private Sub ReSet()
        Dim SV As String = Request.QueryString("SV")
        Dim Db As String = Request.QueryString("Db")
        ' Only the session's own server and database (the top bar's link), never one the request names.
        If SV <> String.Empty And Db <> String.Empty AndAlso SV = ClsPub.curSV AndAlso Db = ClsPub.curDB Then
            Dim UC As New GARRAVEX.UserConn.UserConn
            ' Runs on every request, postbacks included, because Page_Load calls it before the
            ' postback exit.
            UC.ReSet(SV, Db)
        End If
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetPageNoCache()
        ReSet()
        If Request.QueryString("Quit") <> "" Then
            If Request.QueryString("Quit").ToLower = "true" Then
                Session.RemoveAll()
                Try
                    Dim LoginCookie As HttpCookie = Request.Cookies("CardLogin")
                    ' Expiring the cookie now and appending it makes the browser drop it; if no
                    ' CardLogin cookie exists, the null reference is caught and logout goes on.
                    LoginCookie.Expires = Now()
                    Response.AppendCookie(LoginCookie)
                Catch ex As Exception

                End Try
                Response.Write("<script>window.close();</script>")
                ' Ends the response so nothing after the close script is rendered.
                Response.End()

            End If
        End If
        ' The login check and key handling run only on the first load.
        If Me.Page.IsPostBack Then Exit Sub
        '-------------检查用户是否在线
        Dim uc As New GARRAVEX.UserConn.UserConn
        Dim UID As Integer = 0
        Try
            ' If Get_UID throws, UID stays 0 and the user is handled as not logged in.
            UID = uc.Get_UID()
        Catch ex As Exception

        End Try

        If UID = 0 Then
            If Not (Request.Cookies("CardLogin") Is Nothing) Then
                uc.SerDBName = ASClass.DbConn.DbName '服务器、数据库和角色取自SysInitVal.ini，不在cookie中
                uc.SerRoleName = ASClass.DbConn.RoleName
                uc.SerRolePsw = ASClass.DbConn.RolePsw
                uc.SerSVName = ASClass.DbConn.SvName
                ' Both credentials come from the CardLogin cookie through DES.DecryptDES, and
                ' ReSet then connects with them.
                uc.UserName = DES.DecryptDES(Request.Cookies("CardLogin").Item("UserName"), "CardLogin")
                uc.UserPsw = DES.DecryptDES(Request.Cookies("CardLogin").Item("UserPsw"), "CardLogin") '口令的MD5(132、148写入)
                uc.curSV = uc.SerSVName
                uc.curDB = uc.SerDBName
                uc.ReSet(uc.SerSVName, uc.SerDBName)
            Else
                ' Saves the requested key so the block below can restore it once Login.aspx sends
                ' the user back.
                Session("Referrer") = Request("Key")
                Response.Redirect("Login.aspx")
            End If
        End If
        If Not Request.UrlReferrer Is Nothing AndAlso Request.UrlReferrer.ToString.IndexOf("Login.aspx") <> -1 AndAlso Not Session("Referrer") Is Nothing AndAlso Not Session("Referrer") = String.Empty Then
            Me.SeachKey.Value = Session("Referrer")
            Me.SeachData.Attributes.Add("src", "CMMessage.aspx?Key=" & KeyArg(Session("Referrer")))
            ' Cleared after use, so the saved key fills the search only once.
            Session("Referrer") = String.Empty
        End If

        ' Runs after the restore, so a Key in the query string wins over the saved one.
        If Request.QueryString("Key") <> String.Empty Then
            Me.SeachKey.Value = Request("Key")
            Me.SeachData.Attributes.Add("src", "CMMessage.aspx?Key=" & KeyArg(Request("Key")))
        End If

    End Sub

    ' The key goes into the frame's query string: escape what would end or split its value.
    Private Shared Function KeyArg(ByVal key As String) As String
        ' % is replaced first so the escapes added later are not escaped again; for example "a&b%"
        ' becomes "a%26b%25".
        Return key.Replace("%", "%25").Replace("&", "%26").Replace("#", "%23").Replace("+", "%2B")
    End Function

End Class
