Imports System

Imports System.Data
Imports ZaltaTroWeb

Partial Class QKSystem_EditHour
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Edits the hour figures of one record in a dialog, keyed by the "Id" query value: a first
    ''' load fills three boxes from that record, and the click parses them back, saves them with a
    ''' computed total, refreshes the opener and closes.
    ''' </summary>
    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.ServerClick
        Dim PlanHour As Single
        ' Any field that doesn't parse ends the handler silently, so nothing is saved.
        If Not Single.TryParse(Text1.Value, PlanHour) Then Exit Sub
        Dim OHour As Single
        If Not Single.TryParse(Text2.Value, OHour) Then Exit Sub
        Dim VHour As Single
        If Not Single.TryParse(Text3.Value, VHour) Then Exit Sub

        ' Total is plan plus O hours minus V hours, e.g. 8 + 2 - 1 gives 9.
        Dim T_AtOt As Single = PlanHour + OHour - VHour
        Dim kq As New GARRAVEX.KQSystem.UpdateInfo
        kq.UpInfo.PlanHour = PlanHour
        kq.UpInfo.OHour = OHour
        kq.UpInfo.VHour = VHour
        kq.UpInfo.Description = TextArea1.Value
        kq.UpDateInfoEditHour(CInt(Request.QueryString("Id")), T_AtOt)

        ' Resubmits the opener's first form so it shows the saved values.
        Response.Write("<script>dialogArguments.document.forms[0].submit();window.close();</script>")
        Response.End()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Buffer = True
        ' An expiry in the past keeps the dialog from showing cached values when reopened.
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        ' Postbacks skip the reload, so typed edits are not overwritten.
        If Page.IsPostBack = True Then
            Exit Sub
        End If
        Dim M As New GARRAVEX.KQSystem.DataInfo
        Dim dt As DataTable = M.DataInfoFormId(CLng(Request.QueryString("Id")))
        ' Only the first returned row is read.
        Text1.Value = dt.Rows(0).Item("PlanHour").ToString
        Text2.Value = dt.Rows(0).Item("OHour").ToString
        Text3.Value = dt.Rows(0).Item("VHour").ToString
    End Sub

End Class
