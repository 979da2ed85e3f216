' Saves a point from query-string map ID and coordinates plus two form fields on button click,
' then tells the parent window to resubmit its form and close this dialog.
Partial Class GeogMap_Add_point
    Inherits System.Web.UI.Page

    Protected Sub Button1_ServerClick(sender As Object, e As System.EventArgs) Handles Button1.ServerClick
        Dim strJS As String
        Dim m As New GARRAVEX.Map.MapBase

        m.AddPoint(Request.QueryString("MapId"), GeogText.Value, Request.QueryString("x"), Request.QueryString("y"), Select1.Value)

        ' The opener's first form is submitted before the dialog is closed.
        strJS = "parent.GetdialogArguments().document.forms[0].submit();" & _
                "parent.closeWin();"

        Response.Write("<script type='text/javascript'>" & strJS & "</script>")
    End Sub

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        GeogText.Focus()
    End Sub
End Class
