Imports GARRAVEX.UserConn
Imports System.Data
Imports System.Data.SqlClient

Namespace GARRAVEX.KQSystem
Public Class LeaveInfo
    Inherits GARRAVEX.UserConn.UserConn
    ''' <summary>
    ''' Every method passes its parameters to SL_KQLeaveInfo by setting fields on this one object,
    ''' and those fields stay set between calls. A value such as UID, ID or Operation from an
    ''' earlier call is reused unless it is overwritten.
    ''' </summary>
    Public DbLeaveInfo As New ZaltaTro.ClTo_S.Cls_SL_KQLeaveInfo
    Protected _StartTime As Date
    Protected _EndTime As Date
    Public Property StartTime() As Date
        Get
            Return Me._StartTime
        End Get
        Set(ByVal value As Date)
            Me._StartTime = value
        End Set
    End Property
    Public Property EndTime() As Date
        Get
            Return Me._EndTime
        End Get
        Set(ByVal value As Date)
            Me._EndTime = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults are set here, and the operator identity comes from the inherited UserUID and
    ''' UserPsw. The caller still sets UID and Operation before writing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        DbLeaveInfo.Description = ""
        DbLeaveInfo.EndTime = Now
        DbLeaveInfo.WHour = 0
        DbLeaveInfo.ID = 0
        DbLeaveInfo.OperationUid = UserUID
        DbLeaveInfo.Password = UserPsw
        DbLeaveInfo.StartTime = Now
        DbLeaveInfo.UID = 0
        DbLeaveInfo.WName = ""
    End Sub
    ''' <summary>
    ''' Splits StartTime..EndTime into one record per calendar day and calls SL_KQLeaveInfo once per
    ''' day with the Operation already set. For example, day 1 14:00 to day 3 10:00 gives
    ''' IntervalDay 2 and three records: 14:00-23:59:59, 0:00-23:59:59 and 0:00-10:00. If EndTime
    ''' falls on an earlier date, IntervalDay is negative and nothing is written.
    ''' </summary>
    Public Sub WiteDb()
        Dim con As SqlConnection = Me.GetSqlDBconn
        Try
        '计算出天数
        Dim IntervalDay As Integer = (EndTime.Date - StartTime.Date).Days
        '去除时间
        Dim OldStartTime As Date = StartTime.ToShortDateString


        For i As Integer = 0 To IntervalDay
            If i = 0 Then
                DbLeaveInfo.StartTime = OldStartTime.AddDays(i).ToShortDateString + " " + StartTime.ToShortTimeString
            Else
                DbLeaveInfo.StartTime = OldStartTime.AddDays(i).ToShortDateString + " 0:00"
            End If

            ' When the range lies within one day, IntervalDay is 0, so that single record keeps
            ' both the original start time and the original end time.
            If i = IntervalDay Then
                DbLeaveInfo.EndTime = OldStartTime.AddDays(i).ToShortDateString + " " + EndTime.ToShortTimeString
            Else
                DbLeaveInfo.EndTime = OldStartTime.AddDays(i).ToShortDateString + " 23:59:59"
            End If
            DbLeaveInfo.SL_KQLeaveInfo(con)

        Next

        Finally
        ' The connection is closed even if one of the daily calls throws. Days written before the
        ' failure stay written.
        con.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Writes the whole StartTime..EndTime range as a single call with whatever Operation is
    ''' currently set, and returns that call's table.
    ''' </summary>
    Public Function WiteDb_One() As DataTable
        Dim dt As DataTable
        Dim con As SqlConnection = Me.GetSqlDBconn
        DbLeaveInfo.StartTime = StartTime
        DbLeaveInfo.EndTime = EndTime
        dt = DbLeaveInfo.SL_KQLeaveInfo(con)
        con.Close()
        Return dt
    End Function
    Public Function LeaveInfoGetForUid(ByVal Uid As Integer) As DataTable
        Dim dt As DataTable
        Me.DbLeaveInfo.Operation = "Get"
        DbLeaveInfo.UID = Uid
        Dim con As SqlConnection = Me.GetSqlDBconn
        dt = DbLeaveInfo.SL_KQLeaveInfo(con)
        con.Close()
        Return dt
    End Function

    ''' <summary>
    ''' The window covers the whole day named by MyData: it runs from MyData to one second before
    ''' the next midnight, which is 23:59:59 when MyData has no time part.
    ''' </summary>
    Public Function LeaveInfoGetForUid(ByVal Uid As Integer, ByVal MyData As String) As DataTable
        Dim dt As DataTable
        Me.DbLeaveInfo.Operation = "Get"
        DbLeaveInfo.UID = Uid
        DbLeaveInfo.StartTime = MyData
        DbLeaveInfo.EndTime = CDate(MyData).AddDays(1).AddSeconds(-1)
        Dim con As SqlConnection = Me.GetSqlDBconn
        dt = DbLeaveInfo.SL_KQLeaveInfo(con)
        con.Close()
        Return dt
    End Function


    ''' <summary>
    ''' The end bound is pushed to 23:59:59 of EndData, so the whole last day is included.
    ''' </summary>
    Public Function LeaveInfoGetForUid(ByVal Uid As Integer, ByVal StartData As String, ByVal EndData As String) As DataTable
        Dim dt As DataTable
        Me.DbLeaveInfo.Operation = "Get"
        DbLeaveInfo.UID = Uid
        DbLeaveInfo.StartTime = StartData
        DbLeaveInfo.EndTime = CDate(EndData).AddDays(1).AddSeconds(-1)
        Dim con As SqlConnection = Me.GetSqlDBconn
        dt = DbLeaveInfo.SL_KQLeaveInfo(con)
        con.Close()
        Return dt
    End Function
    Public Function LeaveInfoGetForId(ByVal Id As Long) As DataTable
        Dim dt As DataTable
        Me.DbLeaveInfo.Operation = "Get"
        DbLeaveInfo.ID = Id
        Dim con As SqlConnection = Me.GetSqlDBconn
        dt = DbLeaveInfo.SL_KQLeaveInfo(con)
        con.Close()
        Return dt
    End Function
    Public Function LeaveInfoGetForPlanNo(ByVal Id As Long) As DataTable
        Dim dt As DataTable
        Me.DbLeaveInfo.Operation = "GetPlanNo"
        DbLeaveInfo.PlanNo = Id
        Dim con As SqlConnection = Me.GetSqlDBconn
        dt = DbLeaveInfo.SL_KQLeaveInfo(con)
        con.Close()
        Return dt
    End Function
    Public Function LeaveInfoGetForGetPlanNoList(ByVal Uid As Integer, ByVal StartData As String, ByVal EndData As String) As DataTable
        Dim dt As DataTable
        Me.DbLeaveInfo.Operation = "GetPlanNoList"
        DbLeaveInfo.UID = Uid
        DbLeaveInfo.StartTime = StartData
        DbLeaveInfo.EndTime = CDate(EndData).AddDays(1).AddSeconds(-1)
        Dim con As SqlConnection = Me.GetSqlDBconn
        dt = DbLeaveInfo.SL_KQLeaveInfo(con)
        con.Close()
        Return dt
    End Function
    Public Function LeaveInfoDeleteForId(ByVal Id As Long) As DataTable
        Dim dt As DataTable
        Me.DbLeaveInfo.Operation = "Delete"
        DbLeaveInfo.ID = Id
        Dim con As SqlConnection = Me.GetSqlDBconn
        dt = DbLeaveInfo.SL_KQLeaveInfo(con)
        con.Close()
        Return dt

    End Function
    ''' <summary>
    ''' ID goes back to 0, the constructor's value, so an ID left from an earlier call is not sent
    ''' along with PlanNo.
    ''' </summary>
    Public Function LeaveInfoDeleteForPlanNO(ByVal Id As Long) As DataTable
        Dim dt As DataTable
        Me.DbLeaveInfo.Operation = "Delete"
        DbLeaveInfo.ID = 0
        DbLeaveInfo.PlanNo = Id
        Dim con As SqlConnection = Me.GetSqlDBconn
        dt = DbLeaveInfo.SL_KQLeaveInfo(con)
        con.Close()
        Return dt

    End Function
    ''' <summary>
    ''' Each record found for that user and day is deleted with its own Delete call and connection.
    ''' Afterwards Operation is left as "Delete".
    ''' </summary>
    Public Sub LeaveInfoDeleteForDate(ByVal Uid As Integer, ByVal MyData As String)
        Dim dt As DataTable = Me.LeaveInfoGetForUid(Uid, MyData)
        For Each row As DataRow In dt.Rows
            Me.LeaveInfoDeleteForId(row.Item("Id"))
        Next

    End Sub
    Public Sub LeaveInfoDeleteForDate(ByVal Uid As Integer, ByVal MyData As String, ByVal WName As String)
        Dim dt As DataTable = Me.LeaveInfoGetForUid(Uid, MyData)
        For Each row As DataRow In dt.Rows
            ' Only rows whose WName equals the given name are deleted; other records on the same
            ' day stay.
            If WName = row.Item("WName") Then
                Me.LeaveInfoDeleteForId(row.Item("Id"))
            End If
        Next

    End Sub
    ''' <summary>
    ''' Replaces the user's records in the range: first every overlapping record is deleted, then
    ''' one record is added. DbLeaveInfo.UID must already hold the user, because this method never
    ''' sets it.
    ''' </summary>
    Public Function LeaveInfoAdd(ByVal MyStartTime As Date, ByVal MyEndTime As Date) As DataTable
        StartTime = MyStartTime
        EndTime = MyEndTime

        ' The end passed here is MyEndTime minus one day plus one second. The overload then adds
        ' one day and takes one second off again, so the query ends exactly at MyEndTime.
        Dim dt As DataTable = Me.LeaveInfoGetForUid(Me.DbLeaveInfo.UID, MyStartTime, MyEndTime.AddDays(-1).AddSeconds(1))
        For Each row As DataRow In dt.Rows
            Me.LeaveInfoDeleteForId(row.Item("Id"))
        Next
        ' Operation must be set after the loop, because the Get and Delete calls overwrite it.
        ' WiteDb_One then copies back StartTime and EndTime, which the Get query changed.
        Me.DbLeaveInfo.Operation = "Add"
        Return Me.WiteDb_One

    End Function
    ''' <summary>
    ''' Sends every field currently held in DbLeaveInfo, so the caller sets the new values on it
    ''' before calling.
    ''' </summary>
    Public Sub LeaveInfoUpDate(ByVal Id As Integer)
        Me.DbLeaveInfo.ID = Id
        Me.DbLeaveInfo.Operation = "Update"
        Dim con As SqlConnection = Me.GetSqlDBconn
        DbLeaveInfo.SL_KQLeaveInfo(con)
        con.Close()
    End Sub
End Class
End Namespace
