''' <summary>
''' Property/Card_Pa_Borrow_Print.aspx?type=borrow&amp;Ids=&amp;Borrower=&amp;BorroweDate=&amp;CID=: the lending slip that
''' 310's Card_Pa_Borrow opens from 打印借阅单 with the copies confirmed, which no part holds, written from it: the
''' entry CID's title, the copies, the borrower, the date and the operator, to print.
''' </summary>
Public Class Property_Card_Pa_Borrow_Print
    Inherits System.Web.UI.Page

    Protected WithEvents Subject As System.Web.UI.WebControls.Label
    Protected WithEvents Ids As System.Web.UI.WebControls.Label
    Protected WithEvents Borrower As System.Web.UI.WebControls.Label
    Protected WithEvents BorroweDate As System.Web.UI.WebControls.Label
    Protected WithEvents Officer As System.Web.UI.WebControls.Label
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pub As New ClsPub
        Dim cnn As SqlClient.SqlConnection = pub.cnQuatatix
        pub.Gca.CID = CLng(Request.QueryString("CID"))
        Dim catalog As DataTable = pub.Gca.GetCatalog(cnn)
        cnn.Close()
        If catalog.Rows.Count > 0 Then Subject.Text = Server.HtmlEncode(catalog.Rows(0)("Subject").ToString)
        Ids.Text = Server.HtmlEncode(Request.QueryString("Ids").TrimEnd(","c))
        Borrower.Text = Server.HtmlEncode(Request.QueryString("Borrower"))
        BorroweDate.Text = Server.HtmlEncode(Request.QueryString("BorroweDate"))
        Officer.Text = Server.HtmlEncode(ClsPub.curCName)
    End Sub
End Class
