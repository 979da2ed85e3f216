Imports System.Data
''' <summary>
''' Written for 273's recount.aspx, which loads it (no part holds it): the case register (TW_Tsajdjb) of the dates in the region Area under the TW root mireMexTWInfoTid.
''' </summary>
Public Class TWInfoManagement_Recount_TZDJ
    Inherits TWInfoManagement_Recount_CountControl
    Private _OrgName As String = "mireMexTWInfoTid"
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Rec As New ZaltaTro.ClTo_T.Cls_TW_Tsajdjb
        Dim user As New GARRAVEX.UserConn.UserConn
        Dim sqlx As System.Data.SqlClient.SqlConnection = user.GetSqlDBconn
        Dim Dt As DataTable
        Try
        Rec.OperationUid = user.UserUID
        Rec.Password = user.UserPsw
        Rec.DateFrom = _StTime
        Rec.DateTo = _EnTime
        Rec.Desc1 = ""
        Rec.Desc2 = ""
        Rec.Desc3 = ""
        Rec.CID = GetCID(_Area, _OrgName)
        Dt = Rec.TW_Tsajdjb(sqlx)
        Finally
            sqlx.Close()
        End Try
        Bind(Dt)
    End Sub
End Class
