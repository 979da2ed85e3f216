Imports System.Data.SqlClient
Imports ZaltaTro
Imports GARRAVEX.UserConn

Namespace GARRAVEX.KQSystem
''' <summary>
''' Inherits UserConn, so UserUID, UserPsw and GetSqlDBconn come from the base connection state. One
''' UpInfo request object is reused by every call on the instance and keeps field values left by
''' earlier calls.
''' </summary>
Public Class UpdateInfo
    Inherits GARRAVEX.UserConn.UserConn
    Public UpInfo As New ZaltaTro.ClTo_S.Cls_SL_KQUpdateInfo

    ''' <summary>
    ''' Sets the times to now and the credentials to the base user, so a request sent before any
    ''' other setter still carries values.
    ''' </summary>
    Sub New()
        UpInfo.WorkDate = Now()
        UpInfo.Createtime = Now()
        UpInfo.CheckTime = Now()
        UpInfo.Description = ""
        UpInfo.OperationUid = UserUID
        UpInfo.Password = UserPsw
    End Sub

    '0 上班 1 下班 2. 系统 3 工时 4 。。。。
    Sub UpdateInfoAdd(ByVal InorOut As Integer, ByVal Id As Integer, ByVal Uid As Integer, ByVal CheckTime As Date, ByVal Description As String)
        UpInfo.InorOut = InorOut
        UpInfo.OperationUid = UserUID
        UpInfo.Password = UserPsw
        UpInfo.UID = Uid
        UpInfo.ID = Id
        UpInfo.CheckTime = CheckTime
        UpInfo.Createtime = Now()
        UpInfo.Description = Description
        ' Converting through the short date string drops the time, so WorkDate holds midnight of
        ' the CheckTime day.
        UpInfo.WorkDate = CDate(CheckTime.ToShortDateString)
        UpInfo.Operation = "Add"
        Dim SqlConn As SqlConnection = GetSqlDBconn()
        Try
            UpInfo.SL_KQUpdateInfo(SqlConn)
        Finally
            SqlConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Only InorOut, ID, Whour and Createtime are set here. UID, CheckTime and the other fields
    ''' keep whatever the constructor or the last call left on UpInfo.
    ''' </summary>
    Sub UpDateInfoEditHour(ByVal Id As Integer, ByVal Hour As Single)
        UpInfo.InorOut = 3
        UpInfo.ID = Id
        UpInfo.Whour = Hour
        UpInfo.Createtime = Now()
        UpInfo.Operation = "Add"
        Dim SqlConn As SqlConnection = GetSqlDBconn()
        UpInfo.SL_KQUpdateInfo(SqlConn)
        SqlConn.Close()
    End Sub

    Function UpDateInfoGet(ByVal Uid As Integer, ByVal ChDate As Date) As DataTable
        UpInfo.Operation = "GetUID"
        UpInfo.UID = Uid
        UpInfo.WorkDate = CDate(ChDate.ToShortDateString)
        Dim SqlConn As SqlConnection = GetSqlDBconn()
        Dim dt As DataTable = UpInfo.SL_KQUpdateInfo(SqlConn)
        SqlConn.Close()
        UpDateInfoGet = dt
    End Function

End Class

End Namespace
