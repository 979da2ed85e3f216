Imports GARRAVEX

Partial Class ProcessMail_ProcessForm_Print
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A non-numeric MailId query value makes this implicit conversion throw.
        Dim MailId As Integer = Request.QueryString("MailId")
        Dim MailBase As New ProcessMail.MailBase
        Dim dt As DataTable = MailBase.GetMailTo(MailId)
        ProcessForm1.TypeMode = ProcessMail_ProcessForm.Mode.Print
        ' Only the first returned row is used; if GetMailTo returns no rows, Rows(0) throws.
        ProcessForm1.NowProcess = dt.Rows(0)
    End Sub
End Class
