' Supplies SQL Server connection settings read from SysInitVal.ini in the application's root
' folder, and builds connections from them. The four read-only properties all go through
' GetParameters, which reads application-wide state. When a key is missing there, it calls ReshSer
' to reload all four values from the [login] section. ReshSer is also a web method, so the
' settings can be re-read on demand. The GetSqlConn overloads pass these values to Cls_ConnectDb
' and return the result of its Connect.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient
Public Class ServerCon
    ''' <summary>
    ''' Win32 ANSI call that fills the caller's string buffer and returns the number of characters
    ''' copied.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public ReadOnly Property ServerName() As String
        '取得当前服务器
        Get
            Return GetParameters("m_sCurSV")
        End Get
    End Property
    Public ReadOnly Property DataBaseName() As String
        '取得当前数据库名称()
        Get
            Return GetParameters("m_sCurDB")
        End Get
    End Property
    Public ReadOnly Property RoleName() As String
        Get
            '取得用户Role Name
            Return GetParameters("m_sRoleUsr")
        End Get
    End Property
    Public ReadOnly Property RolePassword() As String
        '取得用户Role Password
        Get
            Return GetParameters("m_sRolePwd")
        End Get
    End Property
    Protected Function GetParameters(ByVal ParameterName As String) As String
        ' Only a missing entry triggers a reload, so a value stored earlier as an empty string is
        ' returned as is. If the reload throws, the key can stay missing and Nothing is returned.
        If HttpContext.Current.Application.Item(ParameterName) Is Nothing Then
            ReshSer()
        End If
        GetParameters = HttpContext.Current.Application.Item(ParameterName)
    End Function
    <WebMethod(Description:="设置本地的数据库链接参数")> Public Function ReshSer() As Boolean
        Dim iCnt As Short
        Dim sTemp As String
        Dim sFN As String
        Try
            sFN = HttpContext.Current.Request.PhysicalApplicationPath + "SysInitVal.ini"
            ' The buffer is 255 spaces. The returned count trims the padding, so "SRV01" gives
            ' iCnt 5. A missing key yields the default "" and a count of 0, which stores an empty
            ' string.
            sTemp = Space(255)
            iCnt = GetPrivateProfileString("login", "ServerName", "", sTemp, 255, sFN)
            HttpContext.Current.Application.Item("m_sCurSV") = sTemp.Substring(0, iCnt)

            sTemp = Space(255)
            sFN = HttpContext.Current.Request.PhysicalApplicationPath + "SysInitVal.ini"
            iCnt = GetPrivateProfileString("login", "DataBaseName", "", sTemp, 255, sFN)
            HttpContext.Current.Application.Item("m_sCurDB") = sTemp.Substring(0, iCnt)

            sTemp = Space(255)
            sFN = HttpContext.Current.Request.PhysicalApplicationPath + "SysInitVal.ini"
            iCnt = GetPrivateProfileString("login", "RoleName", "", sTemp, 255, sFN)
            HttpContext.Current.Application.Item("m_sRoleUsr") = sTemp.Substring(0, iCnt)

            sTemp = Space(255)
            sFN = HttpContext.Current.Request.PhysicalApplicationPath + "SysInitVal.ini"
            iCnt = GetPrivateProfileString("login", "RolePassword", "", sTemp, 255, sFN)
            HttpContext.Current.Application.Item("m_sRolePwd") = sTemp.Substring(0, iCnt)

            ' With an empty server name no Return runs, so the function ends with its default
            ' value, False.
            If HttpContext.Current.Application.Item("m_sCurSV") <> "" Then
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function GetSqlConn() As SqlConnection
        ' Reading the properties may trigger the first load of the ini file.
        Dim objConn As New ZaltaTro.ClTo_C.Cls_ConnectDb
        With objConn
            .ServerName = ServerName
            .DatabaseName = DataBaseName
            .User_uid = RoleName
            .User_Pwd = RolePassword
            Return .Connect
        End With
    End Function
    ''' <summary>
    ''' The caller picks the server and database, but the credentials still come from the ini
    ''' values.
    ''' </summary>
    Public Function GetSqlConn(ByVal SvName As String, ByVal DbName As String) As SqlConnection
        Dim objConn As New ZaltaTro.ClTo_C.Cls_ConnectDb
        With objConn
            .ServerName = SvName
            .DatabaseName = DbName
            .User_uid = RoleName
            .User_Pwd = RolePassword
            Return .Connect
        End With
    End Function
End Class
