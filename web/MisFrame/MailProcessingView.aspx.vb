''' <summary>
''' Written for 088's mail links (no part holds it): a mail in process, the batch BatChID of CID as 321's whole
''' list shows it, the rows of its step Sequence marked.
''' </summary>
Public Class MisFrame_MailProcessingView
    Inherits ProcessMail_MailToList_more

    Protected Overrides Function Marked(ByVal Row As DataRowView) As Boolean
        Return Row("Sequence").ToString = Request.QueryString("Sequence")
    End Function
End Class
