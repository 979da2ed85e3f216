Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.Hosting.HostingEnvironment
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.Hosting
Imports ZaltaTro.ClToMod

Namespace ASClass
<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class SilverlightService
    Inherits System.Web.Services.WebService

    <WebMethod()> _
    Public Function HelloWorld() As String
        Return "Hello World"
    End Function
    ''' <summary>
    ''' Folder name relative to the application's physical path; TempFilePath resolves every
    ''' temporary upload under it.
    ''' </summary>
    Public ReadOnly Property TempFolder() As String
        Get
            Return "FileTemp"
        End Get
    End Property

    ''' <summary>
    ''' Receives a file in chunks under one FileName. The first chunk removes any leftover temp
    ''' file, every chunk is appended, and the last chunk hands the assembled file to AddFile before
    ''' deleting it. A single-chunk upload sends FirstChunk and LastChunk both True.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="上传文件")> _
    Public Sub Asmx_FileAdvanced(ByVal toFolderId As Long, ByVal Subject As String, ByVal Suffix As String, ByVal FileName As String, ByVal Data() As Byte, ByVal DataLength As Integer, ByVal FirstChunk As Boolean, ByVal LastChunk As Boolean)
        Dim _file As System.IO.FileStream
        Dim tempPath As String = TempFilePath(FileName)
        If FirstChunk Then
            If System.IO.File.Exists(tempPath) Then
                System.IO.File.Delete(tempPath)
            End If
        End If

        ' Append creates the file when it is missing and writes at its end. Only the first
        ' DataLength bytes of Data are written, so a partly filled buffer is allowed.
        _file = File.Open(tempPath, FileMode.Append)
        Try
            _file.Write(Data, 0, DataLength)
        Finally
            _file.Close()
        End Try

        If LastChunk Then
            _file = File.Open(tempPath, FileMode.Open)
            Try
                Dim AddFile As New GARRAVEX.Catalog.AddFile
                AddFile.Cat_ToFolderID = toFolderId
                AddFile.Cat_Subject = Subject
                AddFile.Catalog.FileDate = Now.ToString()
                ' Size is the full assembled length, and CInt throws for files over Int32.MaxValue
                ' bytes.
                AddFile.Catalog.Size = CInt(_file.Length())
                AddFile.Catalog.Suffix = Suffix
                AddFile.NewFile_Stream(_file)
            Finally
                _file.Close()
            End Try
            ' Reached only when NewFile_Stream returns. If it throws, the Finally still closes the
            ' stream, but the temp file stays until a later FirstChunk or CancelUpload for that
            ' name.
            If System.IO.File.Exists(tempPath) Then
                System.IO.File.Delete(tempPath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a client file name into the temp folder. GetFullPath collapses segments such as "..",
    ''' and the prefix check, which includes a trailing separator, rejects anything that resolves
    ''' outside the folder. That covers "..\x.txt", a rooted path and a sibling folder such as
    ''' FileTempOld.
    ''' </summary>
    Private Function TempFilePath(ByVal FileName As String) As String
        Dim baseDir As String = Path.GetFullPath(Path.Combine(HostingEnvironment.ApplicationPhysicalPath, TempFolder))
        Dim basePrefix As String = baseDir.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim fullPath As String = Path.GetFullPath(Path.Combine(baseDir, FileName))
        If Not fullPath.StartsWith(basePrefix, StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("Invalid file name.", "FileName")
        End If
        Return fullPath
    End Function


    <WebMethod(Description:="取消上传")> _
    Public Sub CancelUpload(ByVal FileName As String)
        Dim tempPath As String = TempFilePath(FileName)
        If System.IO.File.Exists(tempPath) Then
            System.IO.File.Delete(tempPath)
        End If
    End Sub

    ''' <summary>
    ''' Returns the DataTable from GetFile2Disk for folder Cid, using the session user's
    ''' credentials. The connection is closed in Finally, and any failure propagates instead of
    ''' returning Nothing.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="获取文件列表")> _
    Public Function GetFileDisk(ByVal Cid As Long) As DataTable
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        Dim dbconn As SqlConnection = UserConn.GetSqlDBconn
        Dim cls As New ZaltaTro.ClTo_G.Cls_GetFile2Disk
        cls.CID = Cid
        cls.OperationUid = UserConn.UserUID
        cls.Password = UserConn.UserPsw

        Dim dt As DataTable = Nothing
        Try
            dt = cls.GetFile2Disk(dbconn)
        Finally
            dbconn.Close()
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Plain property bag with backing fields and no logic of its own.
    ''' </summary>
    Public Class TVItemData
        Private _Id As Long
        Public Property Id() As Long
            Get
                Return _Id
            End Get
            Set(ByVal value As Long)
                _Id = value
            End Set
        End Property

        Private _Pid As Long

        Public Property Pid() As Long
            Get
                Return _Pid
            End Get
            Set(ByVal value As Long)
                _Pid = value
            End Set
        End Property

        Private _Suffix As String
        Public Property Suffix() As String
            Get
                Return _Suffix
            End Get
            Set(ByVal value As String)
                _Suffix = value
            End Set
        End Property

        Private _Subject As String
        Public Property Subject() As String
            Get
                Return _Subject
            End Get
            Set(ByVal value As String)
                _Subject = value
            End Set
        End Property
    End Class

End Class
End Namespace
