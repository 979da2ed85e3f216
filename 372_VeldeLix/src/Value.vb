''' <summary>
''' Holds assembly-wide shared connection settings and an OpenFile flag that starts True.
''' </summary>
Friend Class Value
    Public Shared Conn_UserId As Int32
    Public Shared Conn_UserPwd As String
    Public Shared Conn_SvName As String
    Public Shared Conn_DbName As String
    Public Shared OpenFile As Boolean = True
End Class
