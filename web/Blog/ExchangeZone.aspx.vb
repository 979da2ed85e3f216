Imports GARRAVEXLibrary

''' <summary>
''' Written for 088's and 259's 更多 and 159's 返回 (no part holds it): the topics of box CID's exchange zone (its folder
''' mireMexOrgComm or mireMexMyComm, as 088 and 259 find it), the newest first, each opening 159's ZoneMain.aspx.
''' </summary>
Public Class blog_ExchangeZone
    Inherits System.Web.UI.Page
    Protected WithEvents NameText As System.Web.UI.WebControls.Label
    Protected WithEvents ReToBlog As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Cat_Name As System.Web.UI.WebControls.Label
    Protected WithEvents DataListZone As System.Web.UI.WebControls.DataList
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim GarravexFiles As New GARRAVEX_File
        NameText.Text = Server.HtmlEncode(GarravexFiles.P_GetCatalog(Request.QueryString("CID")).Rows(0)("Subject").ToString)
        Dim ZoneId As Long = 0
        For Each dr As DataRow In GarravexFiles.F_OpenCategory(Request.QueryString("CID")).Rows
            If dr("GDBH").ToString = "mireMexOrgComm" Or dr("GDBH").ToString = "mireMexMyComm" Then
                ZoneId = Convert.ToInt64(dr("ID"))
                Cat_Name.Text = Server.HtmlEncode(dr("Subject").ToString)
            End If
        Next
        If ZoneId <> 0 Then
            DataListZone.DataSource = New DataView(GarravexFiles.F_OpenCategory(ZoneId), "suffix NOT LIKE '#%'", "ID DESC", DataViewRowState.CurrentRows)
            DataListZone.DataBind()
        End If
    End Sub

    Private Sub ReToBlog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReToBlog.Click
        Dim dt As DataTable = New GARRAVEX_Public().P_GetCatalog(Request.QueryString("CID"))
        If dt.Rows(0)("GDBH").ToString = "mireMexOrg" Then
            Response.Redirect("../MisFrame/organization.aspx?CID=" & Request.QueryString("CID"))
        Else
            Response.Redirect("../MisFrame/personal_Out.aspx?CID=" & Request.QueryString("CID"))
        End If
    End Sub
End Class
