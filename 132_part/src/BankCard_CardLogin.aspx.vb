Imports System.Web.Security
Imports System.Data.SqlClient

Partial Class BankCard_CardLogin
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Reads server, database, role name and role password from the login section of
    ''' SysInitVal.ini, loads them into a UserConn, and checks the typed user name against the MD5
    ''' hash of the typed password. On success it calls ReSet, stores both values, passed through
    ''' DES.EncryptDES, in a 24-hour CardLogin cookie and redirects to CardManagement.aspx;
    ''' otherwise it writes an alert script.
    ''' </summary>
    Private Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        Dim path = System.Web.HttpContext.Current.Request.PhysicalApplicationPath
        Dim InItPath As String, SerDBName As String, SerRoleName As String, SerRolePsw As String
        Dim SerSV As String
        InItPath = path & "\SysInitVal.ini"
        SerSV = ZaltaTro.ClToMod.sGetINI(InItPath, "login", "ServerName", "")
        SerDBName = ZaltaTro.ClToMod.sGetINI(InItPath, "login", "DataBaseName", "")
        SerRoleName = ZaltaTro.ClToMod.sGetINI(InItPath, "login", "RoleName", "")
        SerRolePsw = ZaltaTro.ClToMod.sGetINI(InItPath, "login", "RolePassword", "")
        UserConn.SerDBName = SerDBName
        UserConn.SerRoleName = SerRoleName
        UserConn.SerRolePsw = SerRolePsw
        UserConn.SerSVName = SerSV
        UserConn.curSV = SerSV
        UserConn.curDB = SerDBName
        ' Any result above zero counts as a match.
        If UserConn.Check_UID(Text1.Value, System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(Text2.Value, "MD5")) > 0 Then
            UserConn.UserName = Text1.Value
            UserConn.UserPsw = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(Text2.Value, "MD5")
            UserConn.ReSet(SerSV, SerDBName)
            Dim vCC As New System.Web.HttpCookie("CardLogin")
            vCC.Expires = Now.AddHours(24)
            vCC.HttpOnly = True
            ' Secure follows the request, so over plain HTTP the cookie is still sent.
            vCC.Secure = Request.IsSecureConnection
            vCC.Values.Add("UserName", DES.EncryptDES(Text1.Value, "CardLogin"))
            vCC.Values.Add("UserPsw", DES.EncryptDES(UserConn.UserPsw, "CardLogin")) '口令的MD5，不是口令本身
            Response.AppendCookie(vCC)
            ' Redirect ends the response here, so the cookie must be appended first.
            Response.Redirect("CardManagement.aspx")
        Else
            Response.Write("<script>alert('登录失败');</script>")
        End If
    End Sub

End Class
