' Looks up system parameters, servers and databases through the ZaltaTro helper classes, each call
' holding its own SqlConnection from DbConn. GetSysPara targets either the default DbConn
' connection or the server/database pair given to its constructor. SvDb reads server and database
' lists. When the current server has no registered databases, SvDb registers the current database
' first and then reads the list again. Every method closes its connection in a Finally block, so
' the connection is released even when the helper call throws.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Namespace ASClass
Public Class GetSysPara
    ''' <summary>
    ''' Server name used by GetDbSysPara. It is left unset by the parameterless constructor.
    ''' </summary>
    Private _svName As String
    Private _dbName As String
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Binds GetDbSysPara to one server/database pair. GetSysPara ignores these values.
    ''' </summary>
    Public Sub New(ByVal sv As String, ByVal db As String)
        _svName = sv
        _dbName = db
    End Sub
    ''' <summary>
    ''' A parameter of the database given to New (302's DataReFileControl: an attribute QuatatixSys:name).
    ''' </summary>
    Public Function GetDbSysPara(ByVal SysPara As String) As String
        Dim Cls_GetSysPara As New ZaltaTro.ClTo_G.Cls_GetSysPara
        ' The operator UID is resolved for the stored server/database pair rather than taken from
        ' DbConn.UserID. The password is still the shared DbConn.UserPsw.
        Cls_GetSysPara.OperationUid = DbConn.UID(_svName, _dbName)
        Cls_GetSysPara.Password = DbConn.UserPsw
        Cls_GetSysPara.SysPara = SysPara
        ' The connection comes from the same stored pair, so the parameter is read from that
        ' database and not from the default one.
        Dim tmpConn As SqlConnection = DbConn.GetConn(_svName, _dbName)
        Try
            GetDbSysPara = Cls_GetSysPara.GetSysPara(tmpConn)
        Finally
            tmpConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Same lookup as GetDbSysPara, but it uses the default DbConn user and connection and ignores
    ''' the constructor arguments.
    ''' </summary>
    Public Function GetSysPara(ByVal SysPara As String) As String
        'create class instance.
        Dim Cls_GetSysPara As New ZaltaTro.ClTo_G.Cls_GetSysPara
        'set public properites
        Cls_GetSysPara.OperationUid = DbConn.UserID
        Cls_GetSysPara.Password = DbConn.UserPsw
        'set specific properites
        Cls_GetSysPara.SysPara = SysPara

        Dim tmpConn As SqlConnection = DbConn.GetConn
        Try
            GetSysPara = Cls_GetSysPara.GetSysPara(tmpConn)
        Finally
            tmpConn.Close()
        End Try

    End Function

End Class
Public Class SvDb

    ''' <summary>
    ''' Returns every server row. Name and LocalServerName are both passed as empty strings, while
    ''' GetSv passes a name.
    ''' </summary>
    Public Function GetSvList() As DataTable
        Dim Cls_GetServers As New ZaltaTro.ClTo_G.Cls_GetServers
        Dim tmpConn As SqlConnection = DbConn.GetConn
        '-----------------------
        Cls_GetServers.OperationUid = DbConn.UserID
        Cls_GetServers.Password = DbConn.UserPsw
        Cls_GetServers.LocalServerName = ""
        Cls_GetServers.Name = ""
        Dim tmpDt As DataTable = Nothing
        Try
            tmpDt = Cls_GetServers.GetServers(tmpConn)
        Finally
            '---------------------
            tmpConn.Close()
        End Try
        ' The result is assigned only after the connection is closed. An exception from GetServers
        ' propagates and returns nothing.
        GetSvList = tmpDt
    End Function
    Public Function GetSv(ByVal SvName As String) As DataTable
        Dim Cls_GetServers As New ZaltaTro.ClTo_G.Cls_GetServers
        Dim tmpConn As SqlConnection = DbConn.GetConn
        '-----------------------
        Cls_GetServers.OperationUid = DbConn.UserID
        Cls_GetServers.Password = DbConn.UserPsw
        Cls_GetServers.LocalServerName = ""
        Cls_GetServers.Name = SvName
        Dim tmpDt As DataTable = Nothing
        Try
            tmpDt = Cls_GetServers.GetServers(tmpConn)
        Finally
            '---------------------
            tmpConn.Close()
        End Try
        GetSv = tmpDt
    End Function
    ''' <summary>
    ''' Lists the databases of one server and may insert a row before returning.
    ''' </summary>
    Public Function GetDbList(ByVal SvName As String) As DataTable
        Dim Cls_GetDbName As New ZaltaTro.ClTo_G.Cls_GetDbName
        Dim tmpDt As DataTable
        Dim tmpConn As SqlConnection = DbConn.GetConn
        '-----------------------
        Cls_GetDbName.OperationUid = DbConn.UserID
        Cls_GetDbName.Password = DbConn.UserPsw
        Cls_GetDbName.ServerName = SvName
        Cls_GetDbName.DatabaseName = ""
        Try
        tmpDt = Cls_GetDbName.GetDbName(tmpConn)
        ' Auto-registration applies only when the list is empty and the requested server matches
        ' DbConn.SvName, compared without case. For example, "SRV1" against "srv1" qualifies. VB's
        ' And evaluates both sides, so SvName must not be Nothing, even when rows exist.
        If tmpDt.Rows.Count = 0 And SvName.ToLower = DbConn.SvName.ToLower Then
            Dim Cls_AddDbname As New ZaltaTro.ClTo_A.Cls_AddDbname
            ' Registers DbConn.DbName with status 1, using that name as its own description.
            Cls_AddDbname.Status = 1
            Cls_AddDbname.DatabaseName = DbConn.DbName
            Cls_AddDbname.Description = DbConn.DbName
            Cls_AddDbname.OperationUid = DbConn.UserID
            Cls_AddDbname.Password = DbConn.UserPsw
            Cls_AddDbname.ServerName = DbConn.SvName
            Cls_AddDbname.AddDbname(tmpConn)
            ' Re-reads the list on the same open connection so the caller sees the newly added
            ' row.
            tmpDt = Cls_GetDbName.GetDbName(tmpConn)
        End If
        Finally
            '---------------------
            tmpConn.Close()
        End Try
        GetDbList = tmpDt
    End Function
    ''' <summary>
    ''' Unlike GetDbList, this never inserts. An empty table is returned as is.
    ''' </summary>
    Public Function GetDb(ByVal SvName As String, ByVal DbName As String) As DataTable
        Dim Cls_GetDbName As New ZaltaTro.ClTo_G.Cls_GetDbName
        Dim tmpDt As DataTable
        Dim tmpConn As SqlConnection = DbConn.GetConn
        '-----------------------
        Cls_GetDbName.OperationUid = DbConn.UserID
        Cls_GetDbName.Password = DbConn.UserPsw
        Cls_GetDbName.ServerName = SvName
        Cls_GetDbName.DatabaseName = DbName
        Try
            tmpDt = Cls_GetDbName.GetDbName(tmpConn)
        Finally
            '---------------------
            tmpConn.Close()
        End Try
        GetDb = tmpDt
    End Function
End Class
End Namespace
