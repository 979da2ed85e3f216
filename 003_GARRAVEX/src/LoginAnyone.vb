Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Web
Public Class LoginAnyone
    Inherits System.Web.UI.Page
    Dim MyFileInfo As New FileInfo(HttpContext.Current.Request.PhysicalApplicationPath)
    Dim DPath As String = MyFileInfo.DirectoryName
    Dim inifilePath As String = DPath & "\SysInitVal.ini"
    Dim clPub As New ClsPub()
    Sub CheckLogin(ByVal SV As String, ByVal DB As String)

        If ClsPub.curSV = String.Empty Or HttpContext.Current.Request.QueryString("user") = "AnyOne" Then
            UserLoad("AnyOne", SV, DB)
        End If
    End Sub
    Private Sub UserLoad(ByVal UserName As String, ByVal sv As String, ByVal db As String)
        If sv = String.Empty Then
            sv = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "ServerName", "")
        End If
        If db = String.Empty Then
            db = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "DataBaseName", "")
        End If
        Dim strUsrName As String = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "RoleName", "")
        Dim strPWD, strpsw As String
        Dim strPath As String = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "RolePassword", "")

        ClsPub.SV = Trim(sv)
        ClsPub.DB = Trim(db)
        ClsPub.curSV = Trim(sv)
        ClsPub.curDB = Trim(db)
        ClsPub.RoleUsr = Trim(strUsrName)
        ClsPub.RolePwd = Trim(strPath)
        ClsPub.curName = UserName

        Dim objIsUser As New ZaltaTro.ClTo_I.Cls_IsUserName
        Dim objconn As New GARRAVEX.UserConn.UserConn
        Dim conn As SqlClient.SqlConnection = objconn.GetSqlDBconn()

        objIsUser.UserName = UserName
        objIsUser.Password = ""
        objIsUser.RPW = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("RPW_SECRET_PLACEHOLDER", "MD5")


        Dim UID As Integer = objIsUser.IsUserName(conn)
        strPWD = objIsUser.UPW
        If UID = 0 Then
            objIsUser.UserName = "Anyone"
            objIsUser.Password = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("", "MD5")
            UID = objIsUser.IsUserName(conn)
            strPWD = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("", "MD5")
        End If

        Try
            ClsPub.sUserVer = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "SysVerName", "")
            Dim dt As New DataTable()
            objIsUser.UserName = UserName
            objIsUser.Password = strPWD & ",###LOGIN" '修改密码 获取菜单
            Dim operationUid As Integer = objIsUser.IsUserName(conn)
            dt = clPub.getRightMenu(conn, operationUid, objIsUser.Password, "DB,1", 999)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ClsPub.nUserVer = dt.Rows(0)("Sequence")
            End If
        Catch ex As Exception
            Response.Redirect("err.aspx?err=7")
        End Try
        ClsPub.OperationUid = UID
        ClsPub.Password = strPWD
        ClsPub.curUID = UID
        ClsPub.DolikeTag = New GARRAVEXLibrary.UserConfig().DolikeTag
        ClsPub.nVsNum = clPub.GetVsNumType(conn)

        ClsPub.HasActiveX = True
        Dim S As New GARRAVEXLibrary.UserConfig

        conn.Close()
        Dim cookie As New HttpCookie("login") 'withexpires
        cookie.Expires = DateTime.Now.AddDays(999)
        cookie.HttpOnly = True
        cookie.Secure = HttpContext.Current.Request.IsSecureConnection
        Dim RawUrl As String = HttpContext.Current.Request.RawUrl.ToUpper()
        Dim applicationPath As String = HttpContext.Current.Request.ApplicationPath.ToUpper()
        cookie.Path = HttpContext.Current.Request.RawUrl.Substring(RawUrl.IndexOf(applicationPath), applicationPath.Length)
        cookie.Values.Add("x1", ClsPub.EncryptDES(UserName, "CHANGEME"))
        cookie.Values.Add("x2", ClsPub.EncryptDES(strPWD, "CHANGEME"))
        cookie.Values.Add("x5", ClsPub.EncryptDES(UID, "CHANGEME"))
        cookie.Values.Add("ActiveX", True)
        HttpContext.Current.Response.AppendCookie(cookie)
    End Sub

    ''' <summary>
    ''' 得到登录信息
    ''' </summary>
    Public Function getSignInInfo(ByVal SignInPara As String) As String
        Dim IniPath As String = HttpContext.Current.Request.PhysicalApplicationPath & "SysInitVal.ini"
        Return ZaltaTro.ClToMod.sGetINI(IniPath, "login", SignInPara, "")
    End Function
End Class
