Imports ZaltaTro.ClToMod
Imports GARRAVEX.UserConn
Imports System.Web
Imports DES
Imports System.Web.Security

Partial Public Class Client_Management_Login
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' On a Button1 click, checks the entered name and MD5-hashed password and, if they are
    ''' accepted, stores both in a cookie and opens CMSearch.aspx.
    ''' </summary>
    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick


        Dim uconn As New UserConn
        Dim curDir As String = HttpContext.Current.Request.PhysicalApplicationPath
        Dim initFilePath As String = curDir + "\SysInitVal.ini"
        ' The server, database, role and role password are read from the login section of
        ' SysInitVal.ini in the application's physical root.
        Dim sn As String = sGetINI(initFilePath, "login", "ServerName", "")
        Dim dbn As String = sGetINI(initFilePath, "login", "DataBaseName", "")
        Dim sr As String = sGetINI(initFilePath, "login", "RoleName", "")
        Dim pw As String = sGetINI(initFilePath, "login", "RolePassword", "")
        uconn.SerDBName = dbn
        uconn.SerRoleName = sr
        uconn.SerRolePsw = pw
        uconn.SerSVName = sn
        uconn.curSV = sn
        uconn.curDB = dbn

        ' Only a positive result from Check_UID counts as a successful login.
        If uconn.Check_UID(Text1.Value, FormsAuthentication.HashPasswordForStoringInConfigFile(Text2.Value, "MD5")) > 0 Then
            uconn.UserName = Text1.Value
            uconn.UserPsw = FormsAuthentication.HashPasswordForStoringInConfigFile(Text2.Value, "MD5")
            uconn.ReSet(sn, dbn)
            ' The cookie lasts 24 hours, is hidden from page script, and is marked secure only on
            ' HTTPS requests.
            Dim th As New System.Web.HttpCookie("CardLogin")
            th.Expires = Now.AddHours(24)
            th.HttpOnly = True
            th.Secure = Request.IsSecureConnection
            th.Values.Add("UserName", EncryptDES(Text1.Value, "CardLogin"))
            th.Values.Add("UserPsw", EncryptDES(uconn.UserPsw, "CardLogin")) '口令的MD5，不是口令本身
            ' The cookie is appended before the redirect so that it is sent with that response.
            Response.AppendCookie(th)
            Response.Redirect("CMSearch.aspx")
        Else
            ' On failure the page stays where it is and the browser shows an alert.
            Response.Write("<script>alert('登录失败');</script>")
        End If
    End Sub
End Class
