''' <summary>
''' Written for 321's 打印1 (no part holds it), print mode 1 beside 250's MailViewRpt2: the process mail CID's
''' batch BID on one sheet, its title and a row per receiver (step, process, receiver, time, opinion).
''' </summary>
Public Class MailViewRpt1
    Inherits System.Web.UI.Page
    Protected WithEvents LabSubject As System.Web.UI.WebControls.Label
    Protected WithEvents Labfileno As System.Web.UI.WebControls.Label
    Protected WithEvents LabFileDate As System.Web.UI.WebControls.Label
    Protected WithEvents MailRows As System.Web.UI.WebControls.Literal

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim CID As Long = CLng(Request.QueryString("CID"))
        Dim Mail As New GARRAVEX.ProcessMail.MailBase
        Dim Catalog As New GARRAVEX.Catalog.CatalogBase
        Dim File As DataRow = Catalog.GetCatalog(CID).Rows(0)
        LabSubject.Text = Server.HtmlEncode(File("Subject").ToString)
        Labfileno.Text = Server.HtmlEncode(File("FileNo").ToString)
        LabFileDate.Text = CDate(File("FileDate")).ToShortDateString
        Dim Rows As New System.Text.StringBuilder
        For Each Row As DataRowView In New DataView(Mail.GetMailTo(CID, CShort(Request.QueryString("BID"))), "", "Sequence ASC", DataViewRowState.CurrentRows)
            Dim Opinion As String = "未办理"
            If Not IsDBNull(Row("DayBookID")) Then Opinion = Mail.GetDayBookFileStr(CID, CInt(Row("DayBookID")))
            Dim ReTime As String = ""
            If Not IsDBNull(Row("Re_Time")) Then ReTime = CDate(Row("Re_Time")).ToShortDateString
            Rows.AppendFormat("<tr><td>{0}</td><td>{1}</td><td>{2}</td><td>{3}</td><td>{4}</td></tr>", Row("Sequence"), Server.HtmlEncode(Row("Process").ToString), Server.HtmlEncode(Row("Receiver").ToString), ReTime, Opinion)
        Next
        MailRows.Text = Rows.ToString
    End Sub
End Class
