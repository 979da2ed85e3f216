Imports ZaltaTro
Imports System.Data.SqlClient
Imports System.Data.Sql

Namespace ASClass
Public Class DbConn
    ''' <summary>
    ''' Path of the settings file in the application's physical root. It is read through
    ''' HttpContext.Current when the class is first used, so that first use must happen inside a
    ''' request. The two-argument GetValue reads the file from this field.
    ''' </summary>
    Private Shared IniPath As String = System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "SysInitVal.ini"
    Public Sub New()

    End Sub

    ''' <summary>
    ''' ServerName from the [login] section of SysInitVal.ini. GetValue caches it in Application
    ''' state after the first read.
    ''' </summary>
    Public Shared ReadOnly Property SvName() As String
        Get
            Return GetValue("ServerName")
        End Get
    End Property

    Public Shared ReadOnly Property DbName() As String
        Get
            Return GetValue("DataBaseName")
        End Get
    End Property
    Public Shared ReadOnly Property RoleName() As String
        Get
            Return GetValue("RoleName")
        End Get
    End Property
    Public Shared ReadOnly Property RolePsw() As String
        Get
            Return GetValue("RolePassword")
        End Get
    End Property
    ''' <summary>
    ''' Fixed guest account name. UserPsw and UserID both look up this name.
    ''' </summary>
    Public Shared ReadOnly Property UserName() As String
        Get
            Return "AnyOne"
        End Get
    End Property
    Public Shared ReadOnly Property UserID() As Integer
        Get
            ' Not cached: every read opens a connection through GetConn, runs the lookup for the
            ' guest name and password, and closes the connection.
            Return Get_UID(UserName, UserPsw)
        End Get
    End Property
    Public Shared ReadOnly Property UserPsw() As String
        Get
            Return GetpassWord()
        End Get
    End Property
    Public Shared Function GetpassWord() As String
        ' The guest password is looked up once per application and kept in
        ' Application("AnyOnePassWord"). Later calls return the cached string without touching the
        ' database.
        If System.Web.HttpContext.Current.Application("AnyOnePassWord") = Nothing Then
            Dim userpass As New ClTo_I.Cls_IsUserName
            Dim RV As Integer
            Dim APsw As String
            Dim sqlc As SqlConnection
            sqlc = GetConn()
            userpass.UserName = UserName
            userpass.Password = ""
            ' RPW gets the MD5 hash of a fixed string as uppercase hex text, and Password stays
            ' empty. The UPW read back afterwards is the value that gets cached.
            userpass.RPW = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("<ANYONE_RPW_SECRET>", "MD5")
            Try
                RV = userpass.IsUserName(sqlc)
                APsw = userpass.UPW
            Finally
                ' Closing in Finally also covers a throwing IsUserName; in that case nothing is
                ' cached and the next call tries again.
                sqlc.Close()
            End Try
            ' An empty UPW compares equal to Nothing in the check above, so an empty result is
            ' looked up again on the next call.
            System.Web.HttpContext.Current.Application("AnyOnePassWord") = APsw
            Return APsw
        Else
            Return System.Web.HttpContext.Current.Application("AnyOnePassWord").ToString
        End If

    End Function
    Public Shared Function Get_UID(ByVal UserName As String, ByVal UserPsw As String) As Integer
        Dim userpass As New ClTo_I.Cls_IsUserName
        Dim RV As Integer
        userpass.UserName = UserName
        userpass.Password = UserPsw
        Dim sqlc As SqlConnection = GetConn()
        Try
            ' Returns IsUserName's result for the given name and password. The connection is
            ' closed in Finally whether or not the lookup throws.
            RV = userpass.IsUserName(sqlc)
        Finally
            sqlc.Close()
        End Try
        sqlc = Nothing
        Return RV
    End Function

    ''' <summary>
    ''' The guest's UID in database Db of server Sv (302's GetPath).
    ''' </summary>
    Public Shared Function UID(ByVal Sv As String, ByVal Db As String) As Integer
        Dim userpass As New ClTo_I.Cls_IsUserName
        userpass.UserName = UserName
        userpass.Password = UserPsw
        ' Same guest lookup as UserID, but against the server and database passed in. The role
        ' name and password still come from the ini file.
        Dim sqlc As SqlConnection = GetConn(Sv, Db)
        Try
            ' Assigning to the function name sets the return value, which stands after Finally
            ' closes the connection.
            UID = userpass.IsUserName(sqlc)
        Finally
            sqlc.Close()
        End Try
    End Function

    Private Shared Function GetValue(ByVal ValueName As String) As String

        ' VB treats an empty string as equal to Nothing here, so a key that is missing from the
        ' file or empty is read from disk again on every call. The check is outside the lock, so
        ' two requests can both read the file and store the same value.
        If System.Web.HttpContext.Current.Application(ValueName) = Nothing Then

            Dim RTNStr As String
            ' GetPrivateProfileString fills this 255-character buffer and returns how many
            ' characters it copied; longer values come back truncated.
            RTNStr = New String(ChrW(32), 255)
            Dim N As Short

            IniPath = System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "SysInitVal.ini"
            N = GetPrivateProfileString("login", ValueName, String.Empty, RTNStr, 255, IniPath)
            ' Keeps only the copied characters. For example, ServerName=SRV01 gives N=5 and
            ' "SRV01", without the buffer's trailing spaces.
            RTNStr = RTNStr.Substring(0, N)
            System.Web.HttpContext.Current.Application.Lock()
            System.Web.HttpContext.Current.Application(ValueName) = RTNStr
            System.Web.HttpContext.Current.Application.UnLock()
        End If
        Return System.Web.HttpContext.Current.Application(ValueName).ToString
    End Function
    Public Shared Function GetValue(ByVal SecName As String, ByVal ValueName As String) As String
        ' The key includes the section, e.g. "[login]ServerName", so these entries never collide
        ' with the bare-name entries of the private overload, even for the same ini key.
        Dim CacheKey As String = "[" & SecName & "]" & ValueName

        If System.Web.HttpContext.Current.Application(CacheKey) = Nothing Then

            Dim RTNStr As String
            RTNStr = New String(ChrW(32), 255)
            Dim N As Short


            ' Reads from the shared IniPath as last set by the type initializer or the private
            ' GetValue.
            N = GetPrivateProfileString(SecName, ValueName, String.Empty, RTNStr, 255, IniPath)
            RTNStr = RTNStr.Substring(0, N)
            System.Web.HttpContext.Current.Application.Lock()
            System.Web.HttpContext.Current.Application(CacheKey) = RTNStr
            System.Web.HttpContext.Current.Application.UnLock()

        End If

        Return System.Web.HttpContext.Current.Application(CacheKey).ToString
    End Function

    ''' <summary>
    ''' Builds a connection from the four ini values. The caller owns it and must close it, as
    ''' Get_UID and GetpassWord do in Finally.
    ''' </summary>
    Public Shared Function GetConn() As SqlConnection
        Dim SqlDb As New ClTo_C.Cls_ConnectDb

        SqlDb.ServerName = SvName
        SqlDb.DatabaseName = DbName
        SqlDb.User_uid = RoleName
        SqlDb.User_Pwd = RolePsw
        Return SqlDb.Connect(Nothing)
    End Function

    Public Shared Function GetConn(ByVal Sv As String, ByVal Db As String) As SqlConnection
        Dim SqlDb As New ClTo_C.Cls_ConnectDb

        SqlDb.ServerName = Sv
        SqlDb.DatabaseName = Db
        ' Only the role credentials come from the ini file here; the server and database are the
        ' caller's.
        SqlDb.User_uid = RoleName
        SqlDb.User_Pwd = RolePsw
        Return SqlDb.Connect(Nothing)
    End Function

#Region "read ini file by windows API"
    ''' <summary>
    ''' ANSI declaration of the Win32 ini reader. VB marshals the ByVal String buffer so the text
    ''' the API writes is copied back into the caller's string.
    ''' </summary>
    Public Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
#End Region

End Class
End Namespace
