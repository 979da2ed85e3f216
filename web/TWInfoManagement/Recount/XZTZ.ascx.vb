Imports System.Data
''' <summary>
''' Written for 273's recount.aspx, which loads it (no part holds it): the new investments (新增投资, DwtzTj_TWXztz) of the year in the region Area under the TW root mireMexTWInfoEid.
''' </summary>
Public Class TWInfoManagement_Recount_XZTZ
    Inherits TWInfoManagement_Recount_CountControl
    Private _OrgName As String = "mireMexTWInfoEid"
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Rec As New ZaltaTro.ClTo_D.Cls_DwtzTj_TWXztz
        Dim user As New GARRAVEX.UserConn.UserConn
        Dim sqlx As System.Data.SqlClient.SqlConnection = user.GetSqlDBconn
        Dim Dt As DataTable
        Try
        Rec.OperationUid = user.UserUID
        Rec.Password = user.UserPsw
        Rec.NianDu = CShort(_Year)
        Rec.Desc1 = ""
        Rec.Desc2 = ""
        Rec.Desc3 = ""
        Rec.CID = GetCID(_Area, _OrgName)
        Dt = Rec.DwtzTj_TWXztz(sqlx)
        Finally
            sqlx.Close()
        End Try
        Bind(Dt)
    End Sub
End Class
