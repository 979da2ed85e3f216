''' <summary>
''' Written for 321's 更多 (no part holds it): the whole list of the process mail CID's batch BatChID, which 321
''' shows ten receivers a step of: every step, each receiver with his process and opinion; MailId's row marked.
''' </summary>
Public Class ProcessMail_MailToList_more
    Inherits System.Web.UI.Page
    Protected WithEvents LabSubject As System.Web.UI.WebControls.Label
    Protected WithEvents MailRows As System.Web.UI.WebControls.Literal

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim CID As Long = CLng(Request.QueryString("CID"))
        Dim Mail As New GARRAVEX.ProcessMail.MailBase
        LabSubject.Text = Server.HtmlEncode(New GARRAVEX.Catalog.CatalogBase().GetCatalog(CID).Rows(0)("Subject").ToString)
        Dim Rows As New System.Text.StringBuilder
        For Each Row As DataRowView In New DataView(Mail.GetMailTo(CID, CShort(Request.QueryString("BatChID"))), "", "Sequence ASC", DataViewRowState.CurrentRows)
            Dim Opinion As String = "【尚未添加批注】"
            If Not IsDBNull(Row("DayBookID")) Then Opinion = Mail.GetDayBookFileStr(CID, CInt(Row("DayBookID")))
            Rows.AppendFormat("<tr{0}><td>【流程:{1}】</td><td>{2}</td><td>{3}{4}</td><td>{5}</td><td>{6}</td><td>{7}</td></tr>", _
                IIf(Marked(Row), " style='color:#FF6600;'", ""), Row("Sequence"), _
                Server.HtmlEncode(Row("Receiver").ToString), Server.HtmlEncode(Row("Process").ToString), _
                IIf(Row("ProcessDesc").ToString = "", "", "：" & Server.HtmlEncode(Row("ProcessDesc").ToString)), _
                TimeStr(Row("MailToTime"), "-"), TimeStr(Row("Re_Time"), "【尚未处理】"), Opinion)
        Next
        MailRows.Text = Rows.ToString
    End Sub

    ''' <summary>The rows shown marked: the receiver's own (MailId).</summary>
    Protected Overridable Function Marked(ByVal Row As DataRowView) As Boolean
        Return Row("MailId").ToString = Request.QueryString("MailId")
    End Function

    Private Function TimeStr(ByVal Time As Object, ByVal None As String) As String
        If IsDBNull(Time) Then Return None
        Return CDate(Time).ToString("yyyy-MM-dd HH:mm")
    End Function
End Class
