' Stores and queries dated time-span entries for a user through the DbTravelInfo database object.
' StartTime and EndTime hold a requested range. TravelInfoAdd deletes the entries already stored
' for the current UID in that range, then writes one entry spanning it through WiteDb_One. WiteDb
' instead splits a range into one entry per day, linked by a shared plan number. The query and
' delete methods set Operation plus a key (UID, ID, PlanNo or dates) and call SL_KQTravelInfo on a
' fresh connection. Fields a call does not set keep the values left by the constructor or earlier
' calls.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Namespace GARRAVEX.KQSystem
Public Class TravelInfo : Inherits GARRAVEX.UserConn.UserConn
    ''' <summary>
    ''' Shared by all methods of this instance. Its own StartTime and EndTime are separate from the
    ''' properties below and are copied from them only by WiteDb and WiteDb_One.
    ''' </summary>
    Public DbTravelInfo As New ZaltaTro.ClTo_S.Cls_SL_KQTravelInfo
    Protected _StartTime As Date
    Protected _EndTime As Date
    Property StartTime() As Date
        '开始时间
        Get
            Return _StartTime
        End Get
        Set(ByVal value As Date)
            _StartTime = value
        End Set
    End Property
    Property EndTime() As Date
        '结束时间
        Get
            Return _EndTime
        End Get
        Set(ByVal value As Date)
            _EndTime = value
        End Set
    End Property
    Public Sub New()
        DbTravelInfo.EndTime = Now
        DbTravelInfo.ID = 0
        DbTravelInfo.OperationUid = UserUID
        DbTravelInfo.Password = UserPsw
        DbTravelInfo.StartTime = Now
        DbTravelInfo.IsCheck = 0
        DbTravelInfo.RestDays = 0
        DbTravelInfo.UID = 0
        DbTravelInfo.Subject = ""

    End Sub
    Public Sub WiteDb()
        Dim con As SqlConnection = GetSqlDBconn()
        ' Counts the calendar-day boundaries crossed and ignores times of day, so 23:00 to 01:00
        ' the next day gives 1 and two entries. If EndTime is before StartTime the value is
        ' negative and the loop writes nothing.
        Dim dT As Short = (EndTime.Date - StartTime.Date).Days

        ' The short-date string converts back to midnight of the start day, which is the base for
        ' AddDays.
        Dim DateOK As Date = StartTime.ToShortDateString

        Dim PlanNo As Integer = 0
        Dim For_index As Short
        Dim MyBase_Table As DataTable
        ' Example: StartTime day 1 14:00 and EndTime day 3 10:00 give dT 2 and three entries:
        ' 14:00–23:59:59, 0:00–23:59:59 and 0:00–10:00. A single day keeps both original times.
        ' Operation is not set here, so it must be set before the call.
        For For_index = 0 To dT '向数据表写入 单天数据 顺序执行 SL_KQTravelInfo
            DbTravelInfo.PlanNo = PlanNo
            If For_index = 0 Then '第一天
                DbTravelInfo.StartTime = DateOK.AddDays(For_index).ToShortDateString & " " & StartTime.ToShortTimeString

            Else
                DbTravelInfo.StartTime = DateOK.AddDays(For_index).ToShortDateString & " 0:00"
            End If

            If For_index = dT Then '最后一天
                DbTravelInfo.EndTime = DateOK.AddDays(For_index).ToShortDateString & " " & EndTime.ToShortTimeString
            Else
                DbTravelInfo.EndTime = DateOK.AddDays(For_index).ToShortDateString & " 23:59:59"
            End If


            ' The first day goes out with PlanNo 0. The PlanNo returned in the first row is then
            ' sent with each later day, which links all the days under one plan. An empty result
            ' throws at Rows(0).
            MyBase_Table = DbTravelInfo.SL_KQTravelInfo(con)
            PlanNo = MyBase_Table.Rows(0).Item("PlanNo")
        Next
        con.Close()

    End Sub
    Public Function WiteDb_One() As DataTable
        Dim con As SqlConnection = GetSqlDBconn()
        ' Writes the whole range as a single entry. Operation must already be set, as
        ' TravelInfoAdd does.
        DbTravelInfo.StartTime = StartTime
        DbTravelInfo.EndTime = EndTime

        Dim ReT As DataTable
        ReT = DbTravelInfo.SL_KQTravelInfo(con)
        con.Close()
        Return ReT
    End Function
    Public Function TravelInfoGetForUid(ByVal Uid As Integer) As DataTable
        ' Only UID changes here, so the time range is whatever was last set on DbTravelInfo.
        DbTravelInfo.Operation = "Get"
        DbTravelInfo.UID = Uid

        Dim con As SqlConnection = GetSqlDBconn()
        Dim ReT As DataTable
        ReT = DbTravelInfo.SL_KQTravelInfo(con)
        con.Close()
        Return ReT
    End Function
    Public Function TravelInfoGetForUid(ByVal Uid As Integer, ByVal MyData As String) As DataTable
        DbTravelInfo.Operation = "Get"
        DbTravelInfo.UID = Uid
        ' The range runs from the parsed value to one second short of 24 hours later. A date with
        ' no time covers 0:00 to 23:59:59 of that day.
        DbTravelInfo.StartTime = CDate(MyData)
        DbTravelInfo.EndTime = CDate(MyData).AddDays(1).AddSeconds(-1)
        Dim con As SqlConnection = GetSqlDBconn()
        Dim ReT As DataTable
        ReT = DbTravelInfo.SL_KQTravelInfo(con)
        con.Close()
        Return ReT
    End Function
    Public Function TravelInfoGetForUid(ByVal Uid As Integer, ByVal StartData As String, ByVal EndData As String) As DataTable
        DbTravelInfo.Operation = "Get"
        DbTravelInfo.UID = Uid
        DbTravelInfo.StartTime = CDate(StartData)
        ' EndData is widened to the last second of its day, so a query from A to B includes all of
        ' B.
        DbTravelInfo.EndTime = CDate(EndData).AddDays(1).AddSeconds(-1)

        Dim con As SqlConnection = GetSqlDBconn()
        Dim ReT As DataTable
        ReT = DbTravelInfo.SL_KQTravelInfo(con)
        con.Close()
        Return ReT
    End Function

    Public Function TravelInfoGetForId(ByVal Id As Long) As DataTable
        DbTravelInfo.Operation = "Get"
        ' Only ID is set here, and UID, PlanNo and the times keep their earlier values.
        DbTravelInfo.ID = Id

        Dim con As SqlConnection = GetSqlDBconn()
        Dim ReT As DataTable
        ReT = DbTravelInfo.SL_KQTravelInfo(con)
        con.Close()
        Return ReT
    End Function

    Public Function TravelInfoGetForPlanNo(ByVal Id As Long) As DataTable
        DbTravelInfo.Operation = "Get"
        ' The parameter goes into PlanNo, and ID keeps any earlier value.
        DbTravelInfo.PlanNo = Id

        Dim con As SqlConnection = GetSqlDBconn()
        Dim ReT As DataTable
        ReT = DbTravelInfo.SL_KQTravelInfo(con)
        con.Close()
        Return ReT
    End Function
    Public Function TravelInfoGetForGetPlanNoList(ByVal Uid As Integer, ByVal StartData As String, ByVal EndData As String) As DataTable
        DbTravelInfo.Operation = "GetPlanNoList"
        DbTravelInfo.UID = Uid
        DbTravelInfo.StartTime = CDate(StartData)
        DbTravelInfo.EndTime = CDate(EndData).AddDays(1).AddSeconds(-1)

        Dim con As SqlConnection = GetSqlDBconn()
        Dim ReT As DataTable
        ReT = DbTravelInfo.SL_KQTravelInfo(con)
        con.Close()
        Return ReT
    End Function


    Public Function TravelInfoDeleteForId(ByVal Id As Long) As DataTable
        DbTravelInfo.Operation = "Delete"
        DbTravelInfo.ID = Id

        Dim con As SqlConnection = GetSqlDBconn()
        Dim ReT As DataTable
        ReT = DbTravelInfo.SL_KQTravelInfo(con)
        con.Close()
        Return ReT
    End Function
    Public Function TravelInfoDeleteForPlanNo(ByVal Id As Long) As DataTable
        DbTravelInfo.Operation = "Delete"
        ' ID is reset to 0 so that a value left by an earlier call is not sent along with the plan
        ' number.
        DbTravelInfo.ID = 0
        DbTravelInfo.PlanNo = Id

        Dim con As SqlConnection = GetSqlDBconn()
        Dim ReT As DataTable
        ReT = DbTravelInfo.SL_KQTravelInfo(con)
        con.Close()
        Return ReT
    End Function
    Public Sub TravelInfoDeleteForDate(ByVal Uid As Integer, ByVal MyData As String)
        Dim MyBase_Table As DataTable
        Dim MyBase_Row As DataRow
        MyBase_Table = TravelInfoGetForUid(Uid, MyData)
        ' Deletes each entry returned for that day one at a time, each through its own connection.
        For Each MyBase_Row In MyBase_Table.Rows
            TravelInfoDeleteForId(MyBase_Row("Id"))
        Next
    End Sub
    Public Sub TravelInfoDeleteForDate(ByVal Uid As Integer, ByVal MyData As String, ByVal WName As String)
        Dim MyBase_Table As DataTable
        Dim MyBase_Row As DataRow
        MyBase_Table = TravelInfoGetForUid(Uid, MyData)
        For Each MyBase_Row In MyBase_Table.Rows
            ' Only entries whose WName column equals WName are removed.
            If WName = MyBase_Row("WName") Then TravelInfoDeleteForId(MyBase_Row("Id"))
        Next
    End Sub

    Public Function TravelInfoAdd(ByVal MyStartTime As Date, ByVal MyEndTime As Date) As DataTable
        ' The properties are set first because the lookup below overwrites DbTravelInfo's times,
        ' and WiteDb_One copies the range back from these properties.
        StartTime = MyStartTime
        EndTime = MyEndTime
        ' The end passed is one day earlier plus one second, which the three-argument overload
        ' undoes: day 3 10:00:00 becomes day 2 10:00:01 and then day 3 10:00:00 again, so the
        ' lookup spans MyStartTime to MyEndTime. The dates reach the String parameters by
        ' conversion and are parsed back with CDate. The lookup uses the UID already set on
        ' DbTravelInfo.
        Dim MyBase_Table As DataTable = TravelInfoGetForUid(DbTravelInfo.UID, MyStartTime, MyEndTime.AddDays(-1).AddSeconds(1))
        For Each MyBase_Row As DataRow In MyBase_Table.Rows
            ' Every entry found in the range is deleted before the new one is written, so the new
            ' entry replaces them.
            TravelInfoDeleteForId(MyBase_Row("Id"))
        Next

        DbTravelInfo.Operation = "Add"

        Return WiteDb_One()
    End Function
    Public Sub TravelInfoUpDate(ByVal Id As Integer)
        ' Sends every field as it currently stands, so DbTravelInfo must hold the new values
        ' before the call.
        DbTravelInfo.ID = Id
        DbTravelInfo.Operation = "Update"

        Dim con As SqlConnection = GetSqlDBconn()
        Dim ReT As DataTable
        ReT = DbTravelInfo.SL_KQTravelInfo(con)
        con.Close()
    End Sub

End Class
End Namespace
