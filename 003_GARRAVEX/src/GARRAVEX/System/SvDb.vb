Imports System.Data
Imports System.Data.SqlClient
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_A
Namespace GARRAVEX.System
    ''' <summary>
    ''' Reads the server and database registry through a connection to the base class's current
    ''' server and database. Each method opens its own connection and closes it before returning.
    ''' </summary>
    Public Class SvDb
        Inherits GARRAVEX.UserConn.UserConn
        Public Function GetSvList() As DataTable
            Dim MyDB As New Cls_GetServers
            Dim MyConn As SqlConnection = GetSqlDBconn(Me.curSV, Me.curDB)
            ' GetSvList and GetDbList take the operator id from Get_UID for the current server and
            ' database, while GetSv and GetDb use UserUID.
            MyDB.OperationUid = Me.Get_UID(Me.curSV, Me.curDB)
            MyDB.Password = Me.UserPsw
            MyDB.LocalServerName = ""
            MyDB.Name = ""
            Dim Mytb As DataTable = MyDB.GetServers(MyConn)
            MyConn.Close()
            Return Mytb
        End Function
        ''' <summary>
        ''' Passes SvName as Name where GetSvList passes an empty string; otherwise it is the same
        ''' call.
        ''' </summary>
        Public Function GetSv(ByVal SvName As String) As DataTable
            Dim MyDB As New Cls_GetServers
            Dim MyConn As SqlConnection = GetSqlDBconn(Me.curSV, Me.curDB)
            MyDB.OperationUid = Me.UserUID
            MyDB.Password = Me.UserPsw
            MyDB.LocalServerName = ""
            MyDB.Name = SvName
            Dim Mytb As DataTable = MyDB.GetServers(MyConn)
            MyConn.Close()
            Return Mytb
        End Function
        Public Function GetDbList(ByVal SvName As String) As DataTable
            Dim MyDB As New Cls_GetDbName
            Dim MyConn As SqlConnection = GetSqlDBconn(Me.curSV, Me.curDB)
            MyDB.OperationUid = Me.Get_UID(Me.curSV, Me.curDB)
            MyDB.Password = Me.UserPsw
            MyDB.ServerName = SvName
            MyDB.DatabaseName = ""
            Dim Mytb As DataTable = MyDB.GetDbName(MyConn)
            ' Runs when no database row comes back and the requested server is the current one
            ' (compared without regard to case). It registers the current database with status 1
            ' and its own name as description, then reads the list again, so the first call for
            ' the current server seeds its entry.
            If Mytb.Rows.Count = 0 And SvName.ToLower = Me.curSV.ToLower Then
                Dim MyAddDb As New Cls_AddDbname
                MyAddDb.Status = 1
                MyAddDb.DatabaseName = Me.curDB
                MyAddDb.Description = Me.curDB
                MyAddDb.OperationUid = Me.Get_UID(Me.curSV, Me.curDB)
                MyAddDb.Password = Me.UserPsw
                MyAddDb.ServerName = Me.curSV
                MyAddDb.AddDbname(MyConn)
                Mytb = MyDB.GetDbName(MyConn)
            End If
            MyConn.Close()
            Return Mytb
        End Function
        Public Function GetDb(ByVal SvName As String, ByVal DbName As String) As DataTable
            Dim MyDB As New Cls_GetDbName
            Dim MyConn As SqlConnection = GetSqlDBconn(Me.curSV, Me.curDB)
            MyDB.OperationUid = Me.UserUID
            MyDB.Password = Me.UserPsw
            MyDB.ServerName = SvName
            MyDB.DatabaseName = DbName
            Dim Mytb As DataTable = MyDB.GetDbName(MyConn)
            MyConn.Close()
            Return Mytb
        End Function
    End Class
End Namespace
