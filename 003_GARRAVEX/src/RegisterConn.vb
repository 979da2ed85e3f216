Imports GARRAVEX.UserConn
Imports ZaltaTro
Imports System.Data.SqlClient
Imports Ajax
Imports System.Web
Imports System.Web.Security


''' <summary>
''' Reads the [register] section of SysInitVal.ini in the application root, and the id and password
''' of the "anyone" account. Each value is looked up once and cached in Application state under a
''' "register_" key.
''' </summary>
Public Class RegisterConn
    ''' <summary>
    ''' ANSI Win32 call: it writes the INI value into the passed string buffer and returns the
    ''' number of characters copied.
    ''' </summary>
    Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32

    Private Shared IniPath As String = HttpContext.Current.Request.PhysicalApplicationPath + "SysInitVal.ini"

    ''' <summary>
    ''' 服务器名
    ''' </summary>
    Public Shared ReadOnly Property SvName() As String
        Get
            Return RegisterConn.GetValue("ServerName")
        End Get
    End Property
    ''' <summary>
    ''' 数据库名
    ''' </summary>
    Public Shared ReadOnly Property DbName() As String
        Get
            Return RegisterConn.GetValue("DataBaseName")
        End Get
    End Property

    ''' <summary>
    ''' 角色名
    ''' </summary>
    Public Shared ReadOnly Property RoleName() As String
        Get
            Return RegisterConn.GetValue("RoleName")
        End Get
    End Property
    ''' <summary>
    ''' 角色密码
    ''' </summary>
    Public Shared ReadOnly Property RolePsw() As String
        Get
            Return RegisterConn.GetValue("RolePassword")
        End Get
    End Property

    ''' <summary>
    ''' 用户名
    ''' </summary>
    Public Shared ReadOnly Property UserName() As String
        Get
            ' A fixed name; unlike UserID and UserPsw, nothing is looked up.
            Return "AnyOne"
        End Get
    End Property
    ''' <summary>
    ''' 用户编号
    ''' </summary>
    Public Shared ReadOnly Property UserID() As Int32
        Get
            Return RegisterConn.Get_AnyOneUID()

        End Get

    End Property
    ''' <summary>
    ''' anyone的密码
    ''' </summary>
    Public Shared ReadOnly Property UserPsw() As String
        Get
            Return RegisterConn.Get_AnyOnePsw()
        End Get
    End Property

    ''' <summary>
    ''' 获取AnyOne的UID
    ''' </summary>
    Public Shared Function Get_AnyOneUID() As Int32
        ' Both "anyone" helpers run the same lookup and fill both cache keys together, so
        ' whichever runs first serves the other. The = Nothing test compares by value, so a cached
        ' UID of 0 counts as missing and the lookup runs again. Lock guards only the writes: two
        ' first requests can both run the lookup, and the later write wins.
        If HttpContext.Current.Application("register_AnOneUID") = Nothing Then

            Dim IsUserName As New ZaltaTro.ClTo_I.Cls_IsUserName
            Dim Conn As System.Data.SqlClient.SqlConnection = RegisterConn.GetConn()
            IsUserName.UserName = "anyone"
            IsUserName.Password = ""
            ' RPW is set to the MD5 digest, as hex, of a fixed string.
            IsUserName.RPW = FormsAuthentication.HashPasswordForStoringInConfigFile("ANYONE_PASSWORD_PLACEHOLDER", "MD5")
            Dim UID As Int32 = IsUserName.IsUserName(Conn)
            Dim Psw As String = IsUserName.UPW
            Conn.Close()
            HttpContext.Current.Application.Lock()
            HttpContext.Current.Application("register_AnOneUID") = UID
            HttpContext.Current.Application("register_AnOnePsw") = Psw
            HttpContext.Current.Application.UnLock()

        End If
        Return CType(HttpContext.Current.Application("register_AnOneUID"), Int32)


    End Function
    ''' <summary>
    ''' 获取AnyOne的密码
    ''' </summary>
    Public Shared Function Get_AnyOnePsw() As String
        ' Mirrors Get_AnyOneUID. An empty cached password equals Nothing here, so it is looked up
        ' again on each call.
        If HttpContext.Current.Application("register_AnOnePsw") = Nothing Then

            Dim IsUserName As New ZaltaTro.ClTo_I.Cls_IsUserName
            Dim Conn As System.Data.SqlClient.SqlConnection = RegisterConn.GetConn()
            IsUserName.UserName = "anyone"
            IsUserName.Password = ""
            IsUserName.RPW = FormsAuthentication.HashPasswordForStoringInConfigFile("ANYONE_PASSWORD_PLACEHOLDER", "MD5")
            Dim UID As Int32 = IsUserName.IsUserName(Conn)
            Dim Psw As String = IsUserName.UPW
            Conn.Close()
            HttpContext.Current.Application.Lock()
            HttpContext.Current.Application("register_AnOneUID") = UID
            HttpContext.Current.Application("register_AnOnePsw") = Psw
            HttpContext.Current.Application.UnLock()

        End If
        Return CType(HttpContext.Current.Application("register_AnOnePsw"), String)
    End Function


    ''' <summary>
    ''' 读取INI文件指定Section中的指定常量的值
    ''' </summary>
    ''' <param name="ValueName">要读取的常量名称</param>
    Private Shared Function GetValue(ByVal ValueName As String) As String

        ' An absent or empty INI value is cached as "", which still equals Nothing here, so it is
        ' read from the file again on every call.
        If HttpContext.Current.Application("register_" + ValueName) = Nothing Then

            Dim n As Int16
            Dim Value As String
            ' A 255-character buffer for the API to fill. Substring keeps only the n copied
            ' characters, so a value "abc" gives n = 3. Longer values are cut to fit the buffer.
            Value = New String(" "c, 255)
            Dim Section As String = "register"
            Dim Defalult As String = String.Empty
            Dim Size As Int32 = 255
            Dim Path As String = HttpContext.Current.Request.PhysicalApplicationPath + "SysInitVal.ini"
            n = GetPrivateProfileString(Section, ValueName, Defalult, Value, Size, Path)
            Value = Value.Substring(0, n)
            HttpContext.Current.Application.Lock()
            HttpContext.Current.Application("register_" + ValueName) = Value
            HttpContext.Current.Application.UnLock()



        End If

        Return HttpContext.Current.Application("register_" + ValueName).ToString()
    End Function
    ''' <summary>
    ''' 建立与数据库的连接
    ''' </summary>
    Public Shared Function GetConn() As System.Data.SqlClient.SqlConnection

        ' Builds the connection from the INI server and database names and the role credentials.
        ' Each call returns a new connection, which the callers here close.
        Dim Conn As New ZaltaTro.ClTo_C.Cls_ConnectDb
        Conn.ServerName = SvName()
        Conn.DatabaseName = DbName()
        Conn.User_uid = RoleName()
        Conn.User_Pwd = RolePsw()
        Return Conn.Connect()

    End Function

End Class
