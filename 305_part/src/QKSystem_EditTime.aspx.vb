Imports GARRAVEX

Partial Class QKSystem_EditTime
    Inherits System.Web.UI.Page

    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Dim InfoTmp As New KQSystem.UpdateInfo
        Dim iTmp As Integer
        Dim dTmp As Date

        ' Both values are strings, so + joins them before converting to Integer: "1" and "2" give
        ' 12, the reverse of the split in Page_Load.
        iTmp = Select1.Value + Select2.Value
        ' If the date and time text don't parse, nothing is saved and the dialog stays open.
        If Not Date.TryParse(Request.QueryString("Date") + " " + Text1.Value, dTmp) Then Return
        InfoTmp.UpdateInfoAdd(iTmp, Request.QueryString("Id"), Request.QueryString("XUID"), dTmp, TextArea1.Value)

        ' Resubmits the opener's first form so it refreshes, then closes this dialog.
        Response.Write("<script>dialogArguments.document.forms[0].submit();window.close();</script>")
        Response.End()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Request.QueryString("Time") <> "" Then
            ' Time needs at least two characters, or Substring throws.
            Select1.Value = Request.QueryString("Time").Substring(0, 1)
            Select2.Value = Request.QueryString("Time").Substring(1, 1)

            Select1.Disabled = True
            Select2.Disabled = True
        End If
    End Sub
End Class
