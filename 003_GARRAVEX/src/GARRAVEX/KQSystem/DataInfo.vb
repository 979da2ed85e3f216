' Records and queries clock-in and clock-out data through the database object held in DbDataInfo.
' Every method follows the same steps: fill some fields of that object, set Operation to choose
' the action, open a connection from GetSqlDBconn, call SL_KQDataInfo, and close the connection in
' Finally. The object lives as long as the instance, so any field a method does not set keeps its
' value from the constructor or an earlier call. DataInfoCheckin builds on DataInfoAdd and
' GetRowDateTime to confirm that the punch was stored.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports ZaltaTro.ClTo_S

Namespace GARRAVEX.KQSystem
Public Class DataInfo : Inherits GARRAVEX.UserConn.UserConn
    ''' <summary>
    ''' Shared by all methods of this instance. Its OperationUid and Password come from the
    ''' inherited user at construction.
    ''' </summary>
    Public DbDataInfo As New ZaltaTro.ClTo_S.Cls_SL_KQDataInfo
    Public Sub New()
        DbDataInfo.CheckTime = Now
        DbDataInfo.Description = ""
        DbDataInfo.ID = 0
        DbDataInfo.InorOut = 0 '1入 0出
        DbDataInfo.Mac = ""
        DbDataInfo.OperationUid = UserUID
        DbDataInfo.Password = UserPsw
        DbDataInfo.UID = 0
        DbDataInfo.Whour = 0
        DbDataInfo.WorkDate1 = Now
        DbDataInfo.WorkDate2 = Now
    End Sub

    ''' <summary>
    ''' WorkDate1 receives only the date part of WorkDate, while CheckTime keeps the full time. ID,
    ''' Whour and WorkDate2 are sent as they stand.
    ''' </summary>
    Public Function DataInfoAdd(ByVal InorOut As Integer, ByVal Mac As String, ByVal WorkDate As Date, ByVal Description As String, ByVal UID As Integer) As DataTable
        'CheckTime,Description,ID,InorOut,Mac,Operation,OperationUid,Password,UID,WorkDate1,WorkDate2
        DbDataInfo.InorOut = InorOut
        DbDataInfo.Mac = Mac
        DbDataInfo.WorkDate1 = WorkDate.ToShortDateString
        DbDataInfo.Description = Description
        DbDataInfo.CheckTime = WorkDate
        DbDataInfo.UID = UID


        DbDataInfo.Operation = "Add"
        Dim con As SqlConnection = GetSqlDBconn()
        Dim Re As DataTable = Nothing
        Try
            Re = DbDataInfo.SL_KQDataInfo(con)
        Finally
            con.Close()
        End Try
        Return Re
    End Function
    Public Function DataInfoCheckin(ByVal InorOut As Integer, ByVal Mac As String) As String
        ' One timestamp is captured and reused, so the value written is the same one compared
        ' against afterwards.
        Dim CheckTime As Date = Now
        ' Description records the client address as IP:<address>, and the punch is made for the
        ' current user.
        Dim myBase_Table As DataTable = DataInfoAdd(InorOut, Mac, CheckTime, "IP:" & Global.System.Web.HttpContext.Current.Request.UserHostAddress, UserUID)
        If myBase_Table Is Nothing Then
            Return "打卡失败"
        End If
        If myBase_Table.Rows.Count = 0 Then
            Return "打卡失败"
        End If
        ' Part gives how many check-in and check-out column pairs the returned row has. With Part
        ' 2 the loop tests CheckInTime1, CheckOutTime1, CheckInTime2 and CheckOutTime2. Values are
        ' compared as strings, and the default DateTime format has no fractions of a second, so
        ' 08:59:30.412 matches a stored 08:59:30. Part 0, or no match at all, returns an empty
        ' string.
        For I As Short = 1 To CInt(myBase_Table.Rows(0).Item("Part"))
            If GetRowDateTime(myBase_Table.Rows(0).Item("CheckInTime" & I)).ToString = CheckTime.ToString Then
                Return "打卡成功"
            End If
            If GetRowDateTime(myBase_Table.Rows(0).Item("CheckOutTime" & I)).ToString = CheckTime.ToString Then
                Return "打卡成功"
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Turns a cell value into a DateTime, using 1900-1-1 for Nothing, DBNull, empty text or text
    ''' that does not convert. The conversion happens on Return inside Try, so a failed conversion
    ''' is caught.
    ''' </summary>
    Public Function GetRowDateTime(ByVal Row As Object) As DateTime
        If Row Is Nothing Then
            Return "1900-1-1"
        End If
        If IsDBNull(Row) Then
            Return "1900-1-1"
        End If
        If Row.ToString = "" Then
            Return "1900-1-1"
        End If
        Try
            Return Row.ToString
        Catch ex As Exception

            Return "1900-1-1"
        End Try
    End Function
    Public Sub DataInfoDelete(ByVal Id As Long)
        DbDataInfo.ID = Id
        ' Only ID is set here, and the other fields keep their earlier values.
        DbDataInfo.Operation = "Delete"
        Dim con As SqlConnection = GetSqlDBconn()
        Try
            DbDataInfo.SL_KQDataInfo(con)
        Finally
            con.Close()
        End Try
    End Sub

    ''' <summary>
    ''' 根据ID获取打卡数据
    ''' </summary>
    Public Function DataInfoFormId(ByVal Id As Long) As DataTable
        DbDataInfo.ID = Id
        DbDataInfo.Operation = "GetID"
        Dim con As SqlConnection = GetSqlDBconn()
        Dim Re As DataTable = Nothing
        Try
            Re = DbDataInfo.SL_KQDataInfo(con)
        Finally
            con.Close()
        End Try
        Return Re
    End Function
    ''' <summary>
    ''' 获取从 某一天开始到 另一天结束的签到数据
    ''' </summary>
    Public Function DataInfoFormUid(ByVal Uid As Integer, ByVal FormDate As Date, ByVal ToDate As Date) As DataTable
        DbDataInfo.UID = Uid

        DbDataInfo.WorkDate1 = FormDate
        DbDataInfo.WorkDate2 = ToDate

        Dim con As SqlConnection

        '获取员工档案打卡信息
        Dim myUser As DataTable = GetUser(Uid)
        DbDataInfo.Operation = "GetUID"
        ' Uid 0 selects GetAll. Otherwise, a user whose IsMember is 1 gets GetGUID, and anyone
        ' else gets GetUID, including a user that GetUser does not find. GetUser runs even when
        ' Uid is 0.
        If Uid = 0 Then
            DbDataInfo.Operation = "GetAll"
        Else
            If myUser.Rows.Count > 0 Then
                If myUser.Rows(0).Item("IsMember") = 1 Then '如果是部门管理
                    DbDataInfo.Operation = "GetGUID"
                End If
            End If
        End If
        con = GetSqlDBconn()
        Dim Re As DataTable = Nothing
        Try
            Re = DbDataInfo.SL_KQDataInfo(con)
        Finally
            con.Close()
        End Try
        Return Re
    End Function
    ''' <summary>
    ''' 获取当前员工的类别
    ''' </summary>
    Public Function DataInfoGetType(ByVal Uid As Integer) As DataTable
        ' This overload sets only UID, so the date fields keep whatever the constructor or an
        ' earlier call left.
        DbDataInfo.UID = Uid
        DbDataInfo.Operation = "GetType"
        Dim con As SqlConnection = GetSqlDBconn()
        Dim Re As DataTable = Nothing
        Try
            Re = DbDataInfo.SL_KQDataInfo(con)
        Finally
            con.Close()
        End Try
        Return Re
    End Function
    ''' <summary>
    ''' 获取员工某天所在的类别
    ''' </summary>
    Public Function DataInfoGetType(ByVal Uid As Integer, ByVal CheckDate As Date) As DataTable
        ' Sends CheckDate in all three date fields.
        DbDataInfo.UID = Uid
        DbDataInfo.WorkDate1 = CheckDate
        DbDataInfo.WorkDate2 = CheckDate
        DbDataInfo.CheckTime = CheckDate

        DbDataInfo.Operation = "GetType"
        Dim con As SqlConnection = GetSqlDBconn()
        Dim Re As DataTable = Nothing
        Try
            Re = DbDataInfo.SL_KQDataInfo(con)
        Finally
            con.Close()
        End Try
        Return Re
    End Function

    Public Function DataInfoGetTypeWeek(ByVal Uid As Integer) As DataTable
        ' As in the one-argument DataInfoGetType, only UID is set and the dates keep their earlier
        ' values.
        DbDataInfo.UID = Uid

        DbDataInfo.Operation = "GetType7"
        Dim con As SqlConnection = GetSqlDBconn()
        Dim Re As DataTable = Nothing
        Try
            Re = DbDataInfo.SL_KQDataInfo(con)
        Finally
            con.Close()
        End Try
        Return Re
    End Function
    ''' <summary>
    ''' 获取员工某天所在的类别 7天
    ''' </summary>
    Public Function DataInfoGetTypeWeek(ByVal Uid As Integer, ByVal CheckDate As Date) As DataTable
        DbDataInfo.UID = Uid
        ' Only WorkDate1 changes here, and WorkDate2 and CheckTime keep their earlier values.
        DbDataInfo.WorkDate1 = CheckDate

        DbDataInfo.Operation = "GetType7"
        Dim con As SqlConnection = GetSqlDBconn()
        Dim Re As DataTable = Nothing
        Try
            Re = DbDataInfo.SL_KQDataInfo(con)
        Finally
            con.Close()
        End Try
        Return Re
    End Function

End Class
End Namespace
