Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.IO
Imports System.Web.HttpContext

Namespace ASClass
<System.Web.Services.WebService(Namespace:="UpLoadClass")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UpLoadFile
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' The field is Shared, so the text accumulates across every request and instance for the life
    ''' of the application domain: Text("a") followed by Text("b") returns "ab".
    ''' </summary>
    Dim Shared sTestText As String
    <WebMethod(Description:="测试链接")> _
    Public Function Text(ByVal a As String) As String
        sTestText = sTestText + a
        Return sTestText
    End Function

    <WebMethod(EnableSession:=True, Description:="测试链接")> _
    Public Function ConnectText() As String
        Return "OK"
    End Function

    ''' <summary>
    ''' A fresh ServerCon suffices because its settings live in Application state, so this reloads
    ''' them for the whole application.
    ''' </summary>
    <WebMethod(Description:="设置本地的数据库链接参数")> _
    Public Function ReshSer() As Boolean
        Dim SerCon As New ServerCon
        Return SerCon.ReshSer
    End Function

    ''' <summary>
    ''' Application("WebError") is Nothing until something stores it, and ToString then throws.
    ''' </summary>
    <WebMethod(Description:="获取最后出现的错误")> _
    Public Function GetLastError() As String
        Return Current.Application("WebError").ToString
    End Function

    ''' <summary>
    ''' Result of AddFile: the new catalog Id, the batch number, the file extension, and the
    ''' original client path in Temp.
    ''' </summary>
    Public Class TempCat
        Public Id As Long
        Public Batch As Int16
        Public Suffix As String
        Public [Temp] As String
    End Class
    ''' <summary>
    ''' Creates the catalog entry first, then checks FileSysSW with the configured server and
    ''' database plus the caller's credentials. When it is True, the entry is registered through
    ''' FilesDirInfo_Add with batch 0; otherwise AddTempCatlog builds the result. For Path
    ''' "C:\docs\report.pdf", the subject becomes "report" and Suffix ".pdf".
    ''' </summary>
    <WebMethod(Description:="建立临时条目")> _
    Public Function AddFile(ByVal toFolderId As Long, ByVal Path As String, ByVal UserId As Integer, ByVal UserPsw As String) As TempCat
        Dim Catid As Long = AddCat(toFolderId, Path, UserId, UserPsw)
        Dim SerCon As New ServerCon()
        Dim WebSerCon As SerZaltatro.WebSerCon
        WebSerCon.SvName = SerCon.ServerName
        WebSerCon.DbName = SerCon.DataBaseName
        WebSerCon.UserId = UserId
        WebSerCon.UserPsw = UserPsw
        Dim sql As New SerZaltatro()
        If sql.FileSysSW(WebSerCon) Then
            sql.FilesDirInfo_Add(WebSerCon, Catid, 0, IO.Path.GetExtension(Path))
            Dim res As New TempCat
            res.Id = Catid
            res.Batch = 0
            res.Suffix = IO.Path.GetExtension(Path)
            res.Temp = Path
            Return res
        Else
            Return AddTempCatlog(Catid, Path, UserId, UserPsw)
        End If
    End Function

    <WebMethod(Description:="上传临时文件")> _
    Public Function TempImg(ByVal buff As Byte()) As String
        ' Names the file from the current tick count with a fixed .jpg extension, whatever the
        ' bytes are. It returns the file's URL relative to a page one level below the root, and
        ' File.Create overwrites any file of the same name.
        Dim filename As String = DateTime.Now.Ticks.ToString & ".jpg"
        Dim fs As FileStream
        Dim filePath As String = Path.Combine(Server.MapPath("~/FileTemp"), filename)
        Dim s As String = "../FileTemp/" & filename
        fs = File.Create(filePath)
        Try
            fs.Write(buff, 0, buff.Length)
        Finally
            fs.Close()
        End Try
        Return s

    End Function

    ''' <summary>
    ''' Passes the caller's credentials, plus the path split into subject and suffix, to
    ''' AddFile_Services and returns the Long from Add_Catalog.
    ''' </summary>
    Private Function AddCat(ByVal toFolderId As Long, ByVal Path As String, ByVal UserId As Integer, ByVal UserPsw As String) As Long
        Dim fa As New AddFile_Services
        fa.UserId = UserId
        fa.UserPsw = UserPsw
        fa.Cat_ToFolderID = toFolderId
        fa.Cat_Subject = IO.Path.GetFileNameWithoutExtension(Path)
        fa.Cat_Suffix = IO.Path.GetExtension(Path)
        Return fa.Add_Catalog
    End Function

End Class

''' <summary>
''' Database settings are cached in Application state and shared by all requests; the first read of
''' a missing key loads all four from SysInitVal.ini.
''' </summary>
Public Class ServerCon

    Public ReadOnly Property ServerName() As String
        Get
            Return GetParameters("m_sCurSV")
        End Get
    End Property

    Public ReadOnly Property DataBaseName() As String
        Get
            Return GetParameters("m_sCurDB")
        End Get
    End Property
    Public ReadOnly Property RoleName() As String
        Get
            Return GetParameters("m_sRoleUsr")
        End Get
    End Property
    Public ReadOnly Property RolePassword() As String
        Get
            Return GetParameters("m_sRolePwd")
        End Get
    End Property
    ''' <summary>
    ''' After a reload, a key missing from the ini holds an empty string, so it is not reloaded
    ''' again. If ReshSer failed before storing the key, Nothing is returned.
    ''' </summary>
    Protected Function GetParameters(ByVal ParameterName As String) As String
        If System.Web.HttpContext.Current.Application(ParameterName) Is Nothing Then
            ReshSer()
        End If
        Return System.Web.HttpContext.Current.Application(ParameterName)
    End Function

    ''' <summary>
    ''' ANSI Win32 call that copies the value into the preallocated string buffer and returns the
    ''' number of characters copied, without the terminating null.
    ''' </summary>
    Public Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
        ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As String, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) _
        As Integer

    ''' <summary>
    ''' 设置本地的数据库链接参数
    ''' </summary>
    <WebMethod(Description:="设置本地的数据库链接参数")> _
    Public Function ReshSer() As Boolean
        ' Each key is read into a 255-space buffer and cut to the returned count, so a missing key
        ' yields "" from the empty default. The result is True only when ServerName is non-empty.
        ' Otherwise the function ends with its default False, and any exception also gives False.
        Try

            Dim strTempString As String
            Dim strFileName As String
            Dim intCharCount As Short
            strFileName = Current.Request.PhysicalApplicationPath & "SysInitVal.ini"
            strTempString = Space(255)
            intCharCount = GetPrivateProfileString("login", "ServerName", "", strTempString, 255, strFileName)
            Current.Application("m_sCurSV") = strTempString.Substring(0, intCharCount)

            strTempString = Space(255)
            strFileName = Current.Request.PhysicalApplicationPath & "SysInitVal.ini"
            intCharCount = GetPrivateProfileString("login", "DataBaseName", "", strTempString, 255, strFileName)
            Current.Application("m_sCurDB") = strTempString.Substring(0, intCharCount)

            strTempString = Space(255)
            strFileName = Current.Request.PhysicalApplicationPath & "SysInitVal.ini"
            intCharCount = GetPrivateProfileString("login", "RoleName", "", strTempString, 255, strFileName)
            Current.Application("m_sRoleUsr") = strTempString.Substring(0, intCharCount)

            strTempString = Space(255)
            strFileName = Current.Request.PhysicalApplicationPath & "SysInitVal.ini"
            intCharCount = GetPrivateProfileString("login", "RolePassword", "", strTempString, 255, strFileName)
            Current.Application("m_sRolePwd") = strTempString.Substring(0, intCharCount)

            If Current.Application("m_sCurSV") <> "" Then
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Hands the cached server, database and role credentials to Cls_ConnectDb and returns whatever
    ''' its Connect gives; the SqlConnection created here is replaced.
    ''' </summary>
    Public Function GetSqlConn() As System.Data.SqlClient.SqlConnection
        Dim curConn As New ZaltaTro.ClTo_C.Cls_ConnectDb
        Dim connetion As New System.Data.SqlClient.SqlConnection
        With curConn
            .ServerName = Me.ServerName
            .DatabaseName = Me.DataBaseName
            .User_uid = Me.RoleName
            .User_Pwd = Me.RolePassword
            connetion = .Connect
        End With
        Return connetion

    End Function

    ''' <summary>
    ''' Same as the parameterless overload, except that server and database come from the caller;
    ''' the role credentials are still the cached ones.
    ''' </summary>
    Public Function GetSqlConn(ByVal SvName As String, ByVal DbName As String) As System.Data.SqlClient.SqlConnection
        Dim curConn As New ZaltaTro.ClTo_C.Cls_ConnectDb
        Dim connetion As New System.Data.SqlClient.SqlConnection
        With curConn
            .ServerName = SvName
            .DatabaseName = DbName
            .User_uid = Me.RoleName
            .User_Pwd = Me.RolePassword
            connetion = .Connect
        End With
        Return connetion

    End Function
End Class
End Namespace
