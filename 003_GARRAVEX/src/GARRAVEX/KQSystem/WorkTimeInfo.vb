' Wraps the attendance work-time helper, a single ZaltaTro object held in a public field, with one
' method per operation. Each method sets Operation plus a few key fields, opens a connection from
' the inherited GetSqlDBconn, runs the helper and closes the connection. The helper object lives
' as long as the instance, so fields a method does not set keep the values left by the constructor
' or by earlier calls. Add and the other update calls therefore depend on the caller filling the
' public field first.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Namespace GARRAVEX.KQSystem
Public Class WorkTimeInfo
    Inherits GARRAVEX.UserConn.UserConn

    ''' <summary>
    ''' Public so callers can fill record fields before WorkTimeInfoAdd or WorkTimeInfoUpDate. It is
    ''' shared by every method of this instance.
    ''' </summary>
    Public Cls_SL_KQWorkTimeInfo As New ZaltaTro.ClTo_S.Cls_SL_KQWorkTimeInfo
    Public Sub New()
        ' The credentials come from the inherited UserConn members when the instance is
        ' constructed.
        Cls_SL_KQWorkTimeInfo.OperationUid = UserUID
        Cls_SL_KQWorkTimeInfo.Password = UserPsw
        '--------
        Cls_SL_KQWorkTimeInfo.Part = 0
        Cls_SL_KQWorkTimeInfo.StartTime1 = Now()
        Cls_SL_KQWorkTimeInfo.StartTime2 = Now()
        Cls_SL_KQWorkTimeInfo.StartTime3 = Now()
        Cls_SL_KQWorkTimeInfo.StartTime4 = Now()
        Cls_SL_KQWorkTimeInfo.StartY = 30
        Cls_SL_KQWorkTimeInfo.Whour = 0.0
        Cls_SL_KQWorkTimeInfo.WName = ""
        Cls_SL_KQWorkTimeInfo.KQType = 0
        Cls_SL_KQWorkTimeInfo.WorkDate = Now()
        Cls_SL_KQWorkTimeInfo.Description = ""
        Cls_SL_KQWorkTimeInfo.EndTime1 = Now()
        Cls_SL_KQWorkTimeInfo.EndTime2 = Now()
        Cls_SL_KQWorkTimeInfo.EndTime3 = Now()
        Cls_SL_KQWorkTimeInfo.EndTime4 = Now()
        Cls_SL_KQWorkTimeInfo.EndY = 30
        Cls_SL_KQWorkTimeInfo.ID = 0
        Cls_SL_KQWorkTimeInfo.UID = 0
    End Sub

    Public Function WorkTimeInfoGetForUid(ByVal Uid As Integer) As DataTable
        Cls_SL_KQWorkTimeInfo.Operation = "Get"
        Cls_SL_KQWorkTimeInfo.UID = Uid
        ' ID is cleared so the lookup is by user. The by-id lookup clears UID instead.
        Cls_SL_KQWorkTimeInfo.ID = 0
        '------------
        Dim tmpcn As SqlConnection = GetSqlDBconn()
        Dim Tmpdt As DataTable = Cls_SL_KQWorkTimeInfo.SL_KQWorkTimeInfo(tmpcn)
        tmpcn.Close()
        WorkTimeInfoGetForUid = Tmpdt
    End Function
    Public Function WorkTimeInfoGetForUid(ByVal Uid As Integer, ByVal MyDate As Date) As DataTable
        Cls_SL_KQWorkTimeInfo.Operation = "Get"
        Cls_SL_KQWorkTimeInfo.UID = Uid
        Cls_SL_KQWorkTimeInfo.ID = 0
        ' WorkDate stays set after this call, so later operations that read it see this date
        ' unless they overwrite it.
        Cls_SL_KQWorkTimeInfo.WorkDate = MyDate
        '------------
        Dim tmpcn As SqlConnection = GetSqlDBconn()
        Dim Tmpdt As DataTable = Cls_SL_KQWorkTimeInfo.SL_KQWorkTimeInfo(tmpcn)
        tmpcn.Close()
        WorkTimeInfoGetForUid = Tmpdt
    End Function
    Public Function WorkTimeInfoGetForId(ByVal Id As Long) As DataTable
        Cls_SL_KQWorkTimeInfo.Operation = "Get"
        Cls_SL_KQWorkTimeInfo.UID = 0
        Cls_SL_KQWorkTimeInfo.ID = Id
        '------------
        Dim tmpcn As SqlConnection = GetSqlDBconn()
        Dim Tmpdt As DataTable = Cls_SL_KQWorkTimeInfo.SL_KQWorkTimeInfo(tmpcn)
        tmpcn.Close()
        WorkTimeInfoGetForId = Tmpdt
    End Function
    Public Function WorkTimeInfoGetFromTo(ByVal Uid As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As DataTable
        Cls_SL_KQWorkTimeInfo.Operation = "GetFromTo"
        Cls_SL_KQWorkTimeInfo.UID = Uid
        ' The range travels in StartTime1 and EndTime1, which overwrites any start and end values
        ' prepared for a record.
        Cls_SL_KQWorkTimeInfo.StartTime1 = StartDate
        ' KQType is not reset here, so a type set by the four-argument overload or by the caller
        ' still applies to this query.
        Cls_SL_KQWorkTimeInfo.EndTime1 = EndDate

        '------------
        Dim tmpcn As SqlConnection = GetSqlDBconn()
        Dim Tmpdt As DataTable = Cls_SL_KQWorkTimeInfo.SL_KQWorkTimeInfo(tmpcn)
        tmpcn.Close()
        WorkTimeInfoGetFromTo = Tmpdt
    End Function
    Public Function WorkTimeInfoGetFromTo(ByVal Uid As Integer, ByVal StartDate As Date, ByVal EndDate As Date, ByVal KQType As Integer) As DataTable
        Cls_SL_KQWorkTimeInfo.Operation = "GetFromTo"
        Cls_SL_KQWorkTimeInfo.UID = Uid
        Cls_SL_KQWorkTimeInfo.StartTime1 = StartDate
        Cls_SL_KQWorkTimeInfo.EndTime1 = EndDate
        Cls_SL_KQWorkTimeInfo.KQType = KQType

        '------------
        Dim tmpcn As SqlConnection = GetSqlDBconn()
        Dim Tmpdt As DataTable = Cls_SL_KQWorkTimeInfo.SL_KQWorkTimeInfo(tmpcn)
        tmpcn.Close()
        WorkTimeInfoGetFromTo = Tmpdt
    End Function
    Public Sub WorkTimeInfoDell(ByVal Id As Long)
        Cls_SL_KQWorkTimeInfo.Operation = "Delete"
        Cls_SL_KQWorkTimeInfo.UID = 0
        ' Deletes by ID. PlanNo is not cleared, so it keeps whatever an earlier plan-number call
        ' set.
        Cls_SL_KQWorkTimeInfo.ID = Id
        '------------
        Dim tmpcn As SqlConnection = GetSqlDBconn()
        Cls_SL_KQWorkTimeInfo.SL_KQWorkTimeInfo(tmpcn)
        tmpcn.Close()
    End Sub
    Public Function WorkTimeInfoAdd() As DataTable
        ' Sends whatever record fields are currently on Cls_SL_KQWorkTimeInfo, including values
        ' left by earlier queries such as StartTime1 or WorkDate.
        Cls_SL_KQWorkTimeInfo.Operation = "Add"
        Dim tmpcn As SqlConnection = GetSqlDBconn()
        Dim Tmpdt As DataTable = Cls_SL_KQWorkTimeInfo.SL_KQWorkTimeInfo(tmpcn)
        tmpcn.Close()
        WorkTimeInfoAdd = Tmpdt
    End Function
    Public Sub WorkTimeInfoUpDate(ByVal Id As Long)
        ' Only ID and Operation are set. All other fields are written as they currently stand on
        ' the shared object.
        Cls_SL_KQWorkTimeInfo.ID = Id
        Cls_SL_KQWorkTimeInfo.Operation = "UpDate"
        Dim tmpcn As SqlConnection = GetSqlDBconn()
        Cls_SL_KQWorkTimeInfo.SL_KQWorkTimeInfo(tmpcn)
        tmpcn.Close()
    End Sub
    Public Function WorkTimeInfoGetForGetPlanNoList(ByVal Uid As Integer, ByVal WorkDate As Date) As DataTable
        Cls_SL_KQWorkTimeInfo.Operation = "GetPlanNoList"
        Cls_SL_KQWorkTimeInfo.UID = Uid
        Cls_SL_KQWorkTimeInfo.WorkDate = WorkDate

        Dim tmpcn As SqlConnection = GetSqlDBconn()
        Dim Tmpdt As DataTable = Cls_SL_KQWorkTimeInfo.SL_KQWorkTimeInfo(tmpcn)
        tmpcn.Close()
        WorkTimeInfoGetForGetPlanNoList = Tmpdt
    End Function
    Public Function WorkTimeInfoGetForPlanNo(ByVal Id As Long) As DataTable
        Cls_SL_KQWorkTimeInfo.Operation = "GetPlanNo"
        ' The Long argument is stored in PlanNo, not ID.
        Cls_SL_KQWorkTimeInfo.PlanNo = Id
        '------------
        Dim tmpcn As SqlConnection = GetSqlDBconn()
        Dim Tmpdt As DataTable = Cls_SL_KQWorkTimeInfo.SL_KQWorkTimeInfo(tmpcn)
        tmpcn.Close()
        WorkTimeInfoGetForPlanNo = Tmpdt
    End Function
    Public Function WorkTimeInfoDeleteForPlanNO(ByVal Id As Long) As DataTable
        Cls_SL_KQWorkTimeInfo.Operation = "Delete"
        ' ID is cleared so this Delete is keyed on the plan number. Compare WorkTimeInfoDell,
        ' which sets ID.
        Cls_SL_KQWorkTimeInfo.ID = 0
        Cls_SL_KQWorkTimeInfo.PlanNo = Id

        '------------
        Dim tmpcn As SqlConnection = GetSqlDBconn()
        Dim Tmpdt As DataTable = Cls_SL_KQWorkTimeInfo.SL_KQWorkTimeInfo(tmpcn)
        tmpcn.Close()
        ' Unlike WorkTimeInfoDell, this returns the helper's table to the caller.
        WorkTimeInfoDeleteForPlanNO = Tmpdt
    End Function
End Class
End Namespace
