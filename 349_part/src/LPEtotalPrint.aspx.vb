' Takes start and end dates from the query string, shows them HTML-encoded in the heading, and
' gives them to the embedded statistics control as its range.
Partial Class MisFrame_LPEtotalPrint
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim mStar As String = Request.QueryString("St")
        Dim mEnd As String = Request.QueryString("Et")
        Label1.Text = "利用目的与效果统计(" & Server.HtmlEncode(mStar) & "到" & Server.HtmlEncode(mEnd) & ")"
        LPEtotal_All1.StarTime = CDate(mStar)
        ' Appending 23:59 stretches the range to cover the end day itself; CDate throws if either
        ' value is missing or not a date.
        LPEtotal_All1.EndTime = CDate(mEnd & " 23:59")
    End Sub
End Class
