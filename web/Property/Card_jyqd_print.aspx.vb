Imports ZaltaTro.ClTo_G

''' <summary>
''' Property/Card_jyqd_print.aspx?CID=&amp;Type=JY|FF: the print of 172's lending list (借领清单: [打印借阅清单],
''' [打印发放清单]), which no part holds, written from it: entry CID's lendings read as 172 reads them
''' (Cls_GetBorrow), JY those lent, FF those handed out (mode 发放, Card_Pa_Put).
''' </summary>
Public Class Property_Card_jyqd_print
    Inherits System.Web.UI.Page

    Protected Title As System.Web.UI.WebControls.Label
    Protected WithEvents Subject As System.Web.UI.WebControls.Label
    Protected WithEvents DGrid As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CID As Long = Request.QueryString("CID")
        Dim put As Boolean = Request.QueryString("Type") = "FF"
        Dim pub As New ClsPub
        Dim cnn As SqlClient.SqlConnection = pub.cnQuatatix
        pub.Gca.CID = CID
        Dim catalog As DataTable = pub.Gca.GetCatalog(cnn)
        If catalog.Rows.Count > 0 Then Subject.Text = Server.HtmlEncode(catalog.Rows(0)("Subject").ToString)
        Dim getBorrow As New Cls_GetBorrow
        getBorrow.CID = CID
        Dim rows As DataView = getBorrow.GetBorrow(cnn).DefaultView
        cnn.Close()
        rows.RowFilter = IIf(put, "Mode = '发放'", "Mode is null or Mode <> '发放'")
        Title.Text = IIf(put, "发放清单", "借阅清单")
        DGrid.DataSource = rows
        DGrid.DataBind()
    End Sub
End Class
