Namespace ASClass
Public Class GetPath
    ''' <summary>
    ''' Gets the full path of category CID from the default database.
    ''' </summary>
    Public Function Get_Path(ByVal CID As Long) As String
        Dim GetP As New ZaltaTro.ClTo_G.Cls_GetAllPath
        Dim strPath As String = String.Empty
        Dim Conn As New SqlClient.SqlConnection
        GetP.CID = CID
        GetP.OperationUid = DbConn.UserID
        GetP.Password = DbConn.UserPsw
        Conn = DbConn.GetConn()
        ' Finally closes the connection even when GetAllPath throws.
        Try
            strPath = GetP.GetAllPath(Conn)
        Finally
            Conn.Close()
        End Try
        Conn = Nothing
        Return strPath
    End Function
    Public Function Get_Path(ByVal CID As Long, ByVal sv As String, ByVal db As String) As String
        Dim GetP As New ZaltaTro.ClTo_G.Cls_GetAllPath
        Dim strPath As String = String.Empty
        Dim Conn As New SqlClient.SqlConnection
        GetP.CID = CID
        ' The user ID depends on the server and database given, but the password is the same as in
        ' the default overload.
        GetP.OperationUid = DbConn.UID(sv, db)
        GetP.Password = DbConn.UserPsw
        Conn = DbConn.GetConn(sv, db)
        Try
            strPath = GetP.GetAllPath(Conn)
        Finally
            Conn.Close()
        End Try
        Conn = Nothing
        Return strPath
    End Function
End Class
End Namespace
