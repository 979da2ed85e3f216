Imports System.Web.Security.FormsAuthentication
Imports System.Web
Imports System.Web.HttpContext
Imports System.Data.SqlClient
Imports ZaltaTro
Namespace myAjax
''' <summary>
''' Methods marked with Ajax.AjaxMethod have read-write session access. Each method works through a
''' fresh GARRAVEX.UserConn.UserConn instance.
''' </summary>
Public Class AjaxLogin

    '传递用户名与密码
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function CheckIn(ByVal UserName As String, ByVal UserPsw As String, ByVal wCookie As Boolean) As Integer
        ' Reads the server, database, role name and role password from the [login] section of
        ' SysInitVal.ini under the application's physical path. It then checks the user name
        ' against the MD5 hash of the password. It returns 0 on success and -1 on failure.
        Dim conn As New GARRAVEX.UserConn.UserConn
        Dim EIniPath As String = Current.Request.PhysicalApplicationPath
        Dim IniPath As String = EIniPath & "\SysInitVal.ini"
        Dim SerSVName, SerDBName, SerRoleName, SerRolePsw As String
        SerSVName = ClToMod.sGetINI(IniPath, "login", "ServerName", "")
        SerDBName = ClToMod.sGetINI(IniPath, "login", "DataBaseName", "")
        SerRoleName = ClToMod.sGetINI(IniPath, "login", "RoleName", "")
        SerRolePsw = ClToMod.sGetINI(IniPath, "login", "RolePassword", "")
        '检查是否有写cookie 
        '1:创建网上登录全局变量

        conn.SerDBName = SerDBName
        conn.SerRoleName = SerRoleName
        conn.SerRolePsw = SerRolePsw
        conn.SerSVName = SerSVName

        conn.curSV = SerSVName
        conn.curDB = SerDBName

        ' Only a Check_UID result above zero counts as a match. Zero or a negative result returns
        ' -1.
        If conn.Check_UID(UserName, HashPasswordForStoringInConfigFile(UserPsw, "MD5")) > 0 Then
            conn.UserName = UserName
            ' The same MD5 hash is computed again and stored, so UserPsw holds the hash and not
            ' the typed password.
            conn.UserPsw = HashPasswordForStoringInConfigFile(UserPsw, "MD5")
            ' ReSet runs only after the user name and hash have been assigned.
            conn.ReSet(SerSVName, SerDBName)

            ' When the cookie is requested, CardLogin lasts 24 hours and carries the encrypted
            ' user name and the encrypted password hash.
            If wCookie = True Then
                Dim UserCookie As HttpCookie = New HttpCookie("CardLogin")
                UserCookie.Expires = Now.AddHours(24)
                UserCookie.Values.Add("UserName", DES.EncryptDES(UserName, "COOKIE_KEY_PLACEHOLDER"))
                UserCookie.Values.Add("UserPsw", DES.EncryptDES(conn.UserPsw, "COOKIE_KEY_PLACEHOLDER")) '口令的MD5，不是口令本身；服务器、数据库和角色不在cookie中
                Current.Response.AppendCookie(UserCookie)
            End If
            ' Returns 0 after a successful check, whether or not a cookie was written.
            Return 0
        Else
            Return -1
        End If
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function GetUserId() As Integer

        Dim conn As New GARRAVEX.UserConn.UserConn

        ' Returns whatever UserUID the fresh UserConn reports.
        Return conn.UserUID

    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function GetUserName() As String
        Dim conn As New GARRAVEX.UserConn.UserConn

        ' Lower-cases the name; if UserName is Nothing, the call throws a NullReferenceException.
        Return conn.UserName.ToLower
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function GetCookie() As DataTable
        '获取cookie信息 
        Dim dt As New DataTable
        ' The table has a single UserName column. It gets one row only if the cookie is present
        ' and decrypts.
        dt.Columns.Add("UserName") '只回用户名，不回口令和数据库账号

        ' Any failure, including a missing CardLogin cookie, is swallowed, so the caller gets a
        ' table with zero rows.
        Try

            Dim dr As DataRow = dt.NewRow
            dr("UserName") = DES.DecryptDES(Current.Request.Cookies("CardLogin")("UserName"), "COOKIE_KEY_PLACEHOLDER")
            dt.Rows.Add(dr)
        Catch ex As Exception

        End Try
        Return dt
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Sub CheckOut()
        ' Clears the UID, password and display name, then calls LoginAnyOne, which signs in as
        ' "anyone" when it finds UserUID 0.
        Dim conn As New GARRAVEX.UserConn.UserConn
        conn.UserUID = 0
        conn.UserPsw = ""
        conn.UserCName = ""
        LoginAnyOne()
    End Sub
    Sub LoginAnyOne()
        Dim conn As New GARRAVEX.UserConn.UserConn

        ' When a user ID is already set, nothing happens. Only a zero UID leads to the fallback
        ' login.
        If conn.UserUID <> 0 Then
        Else
            Dim conns As New GARRAVEX.UserConn.UserConn
            Dim EIniPath As String = Current.Request.PhysicalApplicationPath
            Dim IniPath As String = EIniPath & "\SysInitVal.ini"
            Dim SerSVName, SerDBName, SerRoleName, SerRolePsw As String
            SerSVName = ClToMod.sGetINI(IniPath, "login", "ServerName", "")
            SerDBName = ClToMod.sGetINI(IniPath, "login", "DataBaseName", "")
            SerRoleName = ClToMod.sGetINI(IniPath, "login", "RoleName", "")
            SerRolePsw = ClToMod.sGetINI(IniPath, "login", "RolePassword", "")
            '检查是否有写cookie 
            '1:创建网上登录全局变量

            conns.SerDBName = SerDBName
            conns.SerRoleName = SerRoleName
            conns.SerRolePsw = SerRolePsw
            conns.SerSVName = SerSVName

            conns.curSV = SerSVName
            conns.curDB = SerDBName

            ' IsUserName runs with the RPW hash computed from a configured constant. Afterwards
            ' UPW supplies the hash that Check_UID checks for "anyone". The integer result of
            ' IsUserName is stored but not used.
            Dim Clas As New ClTo_I.Cls_IsUserName
            Dim myConn As SqlConnection = conns.GetSqlDBconn

            Clas.UserName = "anyone"
            Clas.Password = ""
            Clas.RPW = HashPasswordForStoringInConfigFile("ANYONE_SECRET_PLACEHOLDER", "MD5")
            Dim retu As Integer = Clas.IsUserName(myConn)
            ' The connection is closed before UPW is read.
            myConn.Close()
            Dim uPw As String = Clas.UPW
            ' The "anyone" session is set up only when Check_UID returns above zero. Otherwise the
            ' user stays signed out with UID 0.
            If conns.Check_UID("anyone", uPw) > 0 Then
                conns.UserName = "anyone"
                conns.UserPsw = uPw
                conns.ReSet(SerSVName, SerDBName)
            End If

        End If
    End Sub

End Class
End Namespace
