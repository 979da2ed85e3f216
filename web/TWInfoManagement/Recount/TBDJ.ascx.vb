Imports System.Data
''' <summary>
''' Written for 273's recount.aspx, which loads it (no part holds it): the register (TB_djb) of the region Area under the TW root mireMexTWInfoTid.
''' </summary>
Public Class TWInfoManagement_Recount_TBDJ
    Inherits TWInfoManagement_Recount_CountControl
    Private _OrgName As String = "mireMexTWInfoTid"
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Rec As New ZaltaTro.ClTo_T.Cls_TB_djb
        Dim user As New GARRAVEX.UserConn.UserConn
        Dim sqlx As System.Data.SqlClient.SqlConnection = user.GetSqlDBconn
        Dim Dt As DataTable
        Try
        Rec.OperationUid = user.UserUID
        Rec.Password = user.UserPsw
        Rec.Desc1 = ""
        Rec.Desc2 = ""
        Rec.Desc3 = ""
        Rec.CID = GetCID(_Area, _OrgName)
        Dt = Rec.TB_djb(sqlx)
        Finally
            sqlx.Close()
        End Try
        Bind(Dt)
    End Sub
End Class
