Imports System.Data.SqlClient
Imports ZaltaTro.ClTo_G
Namespace ASClass
Public Class GetPath

    ''' <summary>
    ''' Fills a Cls_GetAllPath with the given CID and the user ID and password held by DbConn, then
    ''' returns what GetAllPath produces on a connection from DbConn's default settings. Clpath
    ''' starts as String.Empty, but an exception from GetAllPath reaches the caller instead of an
    ''' empty result.
    ''' </summary>
    Public Function Get_Path(ByVal CID As Long) As String
        Dim start As Cls_GetAllPath = New Cls_GetAllPath
        Dim Clpath As String                                '返回CLASS的路径
        Dim sqlcon As New SqlConnection
        Clpath = String.Empty
        start.CID = CID
        start.OperationUid = DbConn.UserID
        start.Password = DbConn.UserPsw
        sqlcon = DbConn.GetConn()
        ' The Finally closes the connection whether GetAllPath returns or throws.
        Try
            Clpath = start.GetAllPath(sqlcon)
        Finally
            sqlcon.Close()
        End Try
        sqlcon = Nothing
        Return Clpath
    End Function
    ''' <summary>
    ''' Works like the first overload, except that the connection comes from DbConn.GetConn with the
    ''' given server and database names.
    ''' </summary>
    Public Function Get_Path(ByVal CID As Long, ByVal sv As String, ByVal db As String) As String
        Dim start As Cls_GetAllPath = New Cls_GetAllPath
        Dim Clpath As String                                '返回CLASS的路径
        Dim sqlcon As New SqlConnection
        Clpath = String.Empty
        start.CID = CID
        start.OperationUid = DbConn.UserID
        start.Password = DbConn.UserPsw
        sqlcon = DbConn.GetConn(sv, db)
        Clpath = start.GetAllPath(sqlcon)
        sqlcon.Close()
        sqlcon = Nothing
        Return Clpath
    End Function
End Class

End Namespace
