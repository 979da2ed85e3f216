Imports System.Data.SqlClient
Namespace ASClass
''' <summary>
''' 获取正式库文件相关信息
''' </summary>
Public Class GetFile
    Dim _svName As String
    Dim _dbName As String
    Public Sub New()
        _svName = DbConn.SvName
        _dbName = DbConn.DbName
    End Sub
    Public Sub New(ByVal sv As String, ByVal db As String)
        _svName = sv
        _dbName = db
    End Sub
    ''' <summary>
    ''' 获取文件主表中的记录
    ''' </summary>
    ''' <param name="CID">文件目录ID</param>
    ''' <returns>Datatable</returns>
    Public Function GetFileContent(ByVal CID As Long, ByVal Sequence As Integer) As DataTable
        Dim clsGet As New ZaltaTro.ClTo_G.Cls_GetFileContent
        clsGet.CID = CID
        clsGet.ID = Sequence
        clsGet.OperationUid = DbConn.UserID()
        clsGet.Password = DbConn.UserPsw()

        clsGet.TableName = IIf(Sequence = 0, "Files", "Files_Ext")
        Dim Conn As SqlConnection = DbConn.GetConn(_svName, _dbName)
        Dim dt As DataTable
        Try
            dt = clsGet.GetFileContent(Conn)
        Finally
            Conn.Close()
        End Try
        Return dt
    End Function
    Public Function GetFileList(ByVal CID As Long) As DataTable
        Dim clsGet As New ZaltaTro.ClTo_G.Cls_GetFileList
        clsGet.CID = CID
        clsGet.OperationUid = DbConn.UserID()
        clsGet.Password = DbConn.UserPsw()
        Dim Conn As SqlConnection = DbConn.GetConn(_svName, _dbName)
        Dim dt As DataTable
        Try
            dt = clsGet.GetFileList(Conn)
        Finally
            Conn.Close()
        End Try
        Return dt
    End Function
End Class
End Namespace
