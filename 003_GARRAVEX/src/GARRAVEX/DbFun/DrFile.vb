Imports System.Security.Principal
Imports System.Web

Namespace GARRAVEX.DbFun

Public Class DrFile
    ''' <summary>
    ''' Returns the file system directory setting for one server and database. It reads the
    ''' application-wide cache first and falls back to the system parameter store. The cache key
    ''' upper-cases both names, so "sv1" and "db1" map to "FileSysDir_SV1_DB1".
    ''' </summary>
    Public ReadOnly Property FileSysDir(ByVal SvName As String, ByVal DbName As String) As String
        Get
            Dim ParamSz As String

            ParamSz = GetParameters("FileSysDir_" & SvName.ToUpper & "_" & DbName.ToUpper)   ''  FileSys  目录
            ' A missing key and a stored empty string both read as empty here, so an empty setting
            ' is fetched from the parameter store again on every call.
            If ParamSz = String.Empty Then
                Dim ObGt As New GARRAVEX.System.GetQuatatix_Sys
                ParamSz = ObGt.GetSysPara(SvName, DbName, "FileSysDir")
                ' Storing the fetched value under the same key lets later requests in this
                ' application skip the store lookup.
                HttpContext.Current.Application("FileSysDir_" & SvName.ToUpper & "_" & DbName.ToUpper) = ParamSz
            End If
            Return ParamSz
        End Get
    End Property

    ''' <summary>
    ''' Resolves the setting for the server and database that the current UserConn reports.
    ''' </summary>
    Public ReadOnly Property FileSysDir() As String
        Get
            Dim ServerConn As New GARRAVEX.UserConn.UserConn
            Return Me.FileSysDir(ServerConn.SerSVName, ServerConn.SerDBName)
        End Get
    End Property

    ''' <summary>
    ''' Reports whether the file system switch is on for a server and database, using the same
    ''' cache-then-store lookup as FileSysDir under a "FileSysSW_" key.
    ''' </summary>
    Public ReadOnly Property FileSysSW(ByVal SvName As String, ByVal DbName As String) As Boolean    ''文件系统 是否为真
        Get
            Dim ParamSz As String
            ' Set first so that any value other than on or true leaves the getter returning False.
            FileSysSW = False

            ParamSz = GetParameters("FileSysSW_" & SvName.ToUpper & "_" & DbName.ToUpper)   '' FileSys  文件系统 是 On 是 True 
            If ParamSz = String.Empty Then
                Dim ObGt As New GARRAVEX.System.GetQuatatix_Sys
                ParamSz = ObGt.GetSysPara(SvName, DbName, "FileSysSW")
                HttpContext.Current.Application("FileSysSW_" & SvName.ToUpper & "_" & DbName.ToUpper) = ParamSz
            End If

            ' The comparison ignores case, so "ON", "On" and "TRUE" all give True, while an empty
            ' or unknown value gives False.
            If ParamSz.ToLower = "on" Or ParamSz.ToLower = "true" Then
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property FileSysSW() As Boolean    ''文件系统 是否为真
        Get
            Dim ServerConn As New GARRAVEX.UserConn.UserConn
            Return Me.FileSysSW(ServerConn.SerSVName, ServerConn.SerDBName)
        End Get
    End Property


    ''' <summary>
    ''' Reads one application-state entry and turns a missing entry into an empty string, so callers
    ''' can test against String.Empty.
    ''' </summary>
    Protected Function GetParameters(ByVal ParameterName As String) As String
        If HttpContext.Current.Application(ParameterName) Is Nothing Then
            GetParameters = String.Empty
        Else
            GetParameters = HttpContext.Current.Application(ParameterName)
        End If
    End Function

    ''' <summary>
    ''' Each FilesDirInfo_ method builds one Cls_FilesDirInfo request whose Operation string picks
    ''' the action. It zeroes or empties the fields that action does not use, passes the current
    ''' user's credentials, and closes the connection in Finally even when the call throws. This one
    ''' lists the entries for a CID.
    ''' </summary>
    Function FilesDirInfo_GetCID(ByVal CId As Long) As DataTable
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection
        Dim ObjSL As New ZaltaTro.ClTo_F.Cls_FilesDirInfo
        SqlConn = ServerConn.GetSqlDBconn
        ObjSL.CID = CId
        ObjSL.DID = 0
        ObjSL.FileDir = String.Empty
        ObjSL.Operation = "GetCID"
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw
        ObjSL.Sequence = 0
        Dim dt As DataTable
        Try
            dt = ObjSL.FilesDirInfo(SqlConn)
        Finally
            SqlConn.Close()
        End Try
        FilesDirInfo_GetCID = dt
    End Function

    ''' <summary>
    ''' Sends the same request as FilesDirInfo_GetCID, narrowed to one Sequence within the CID.
    ''' </summary>
    Function FilesDirInfo_GetCIDSeq(ByVal CId As Long, ByVal Seq As Integer) As DataTable
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection
        Dim ObjSL As New ZaltaTro.ClTo_F.Cls_FilesDirInfo
        SqlConn = ServerConn.GetSqlDBconn
        ObjSL.CID = CId
        ObjSL.DID = 0
        ObjSL.FileDir = String.Empty
        ObjSL.Operation = "GetCIDSeq"
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw
        ObjSL.Sequence = Seq
        Dim dt As DataTable
        Try
            dt = ObjSL.FilesDirInfo(SqlConn)
        Finally
            SqlConn.Close()
        End Try
        FilesDirInfo_GetCIDSeq = dt
    End Function

    ''' <summary>
    ''' Returns the request object's FileDir property as it stands after the GetDID call, rather
    ''' than a table, so the directory comes back as a plain string.
    ''' </summary>
    Function FilesDirInfo_GetDID(ByVal Did As Long) As String
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection
        Dim ObjSL As New ZaltaTro.ClTo_F.Cls_FilesDirInfo
        SqlConn = ServerConn.GetSqlDBconn
        ObjSL.CID = 0
        ObjSL.DID = Did
        ObjSL.FileDir = String.Empty
        ObjSL.Operation = "GetDID"
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw
        ObjSL.Sequence = 0
        Try
            ObjSL.FilesDirInfo(SqlConn)
        Finally
            SqlConn.Close()
        End Try
        FilesDirInfo_GetDID = ObjSL.FileDir
    End Function

    Sub FilesDirInfo_Add(ByVal Cid As Long, ByVal Seq As Integer, ByVal Suffix As String)
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection
        Dim ObjSL As New ZaltaTro.ClTo_F.Cls_FilesDirInfo
        SqlConn = ServerConn.GetSqlDBconn
        ObjSL.CID = Cid
        ObjSL.DID = 0
        ObjSL.Suffix = Suffix
        ' Builds year, month and day folders, then a timestamp, the CID and the sequence. The
        ' folder parts are not zero-padded while the timestamp is, so month 3 gives folder "3" but
        ' "03" inside the timestamp. Now() is read separately for each part.
        ObjSL.FileDir = "/" & Now().Year.ToString & "/" & Now().Month.ToString & "/" & Now().Day.ToString & "/" & Now.ToString("yyyyMMddHHmmss") & "_" & Cid.ToString & "_" & Seq.ToString
        ObjSL.Operation = "Add"
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw
        ObjSL.Sequence = Seq
        Try
            ObjSL.FilesDirInfo(SqlConn)
        Finally
            SqlConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the stored directory of one DID with the given path.
    ''' </summary>
    Sub FilesDirInfo_Update(ByVal Did As Integer, ByVal FileDir As String)
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection
        Dim ObjSL As New ZaltaTro.ClTo_F.Cls_FilesDirInfo
        SqlConn = ServerConn.GetSqlDBconn
        ObjSL.CID = 0
        ObjSL.DID = Did
        ObjSL.FileDir = FileDir
        ObjSL.Operation = "Update"
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw
        ObjSL.Sequence = 0
        Try
            ObjSL.FilesDirInfo(SqlConn)
        Finally
            SqlConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Removes one entry by DID.
    ''' </summary>
    Sub FilesDirInfo_DeleteDID(ByVal Did As Integer)
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection
        Dim ObjSL As New ZaltaTro.ClTo_F.Cls_FilesDirInfo
        SqlConn = ServerConn.GetSqlDBconn
        ObjSL.CID = 0
        ObjSL.DID = Did
        ObjSL.FileDir = String.Empty
        ObjSL.Operation = "DeleteDID"
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw
        ObjSL.Sequence = 0
        Try
            ObjSL.FilesDirInfo(SqlConn)
        Finally
            SqlConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Removes the entries for a CID; FilesDirInfo_DeleteCIDSeq narrows this to one sequence.
    ''' </summary>
    Sub FilesDirInfo_DeleteCID(ByVal Cid As Integer)
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection
        Dim ObjSL As New ZaltaTro.ClTo_F.Cls_FilesDirInfo
        SqlConn = ServerConn.GetSqlDBconn
        ObjSL.CID = Cid
        ObjSL.DID = 0
        ObjSL.FileDir = String.Empty
        ObjSL.Operation = "DeleteCID"
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw
        ObjSL.Sequence = 0
        Try
            ObjSL.FilesDirInfo(SqlConn)
        Finally
            SqlConn.Close()
        End Try
    End Sub

    Sub FilesDirInfo_DeleteCIDSeq(ByVal Cid As Integer, ByVal Seq As Integer)
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection
        Dim ObjSL As New ZaltaTro.ClTo_F.Cls_FilesDirInfo
        SqlConn = ServerConn.GetSqlDBconn
        ObjSL.CID = Cid
        ObjSL.DID = 0
        ObjSL.FileDir = String.Empty
        ObjSL.Operation = "DeleteCIDSeq"
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw
        ObjSL.Sequence = Seq
        Try
            ObjSL.FilesDirInfo(SqlConn)
        Finally
            SqlConn.Close()
        End Try
    End Sub

End Class

End Namespace
