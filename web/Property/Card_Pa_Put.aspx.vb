Imports ZaltaTro.ClTo_A

''' <summary>
''' Property/Card_Pa_Put.aspx?CID=&amp;BorrowID=: the 发放 of a paper copy in 172's (and 164's) copies list, beside its
''' 借阅 (310's Card_Pa_Borrow), which no part holds, written from them: copy BorrowID of entry CID handed out to its
''' receiver, as a lending of mode 发放 (AddBorrow) that is not returned, the copy's state 已发放.
''' </summary>
Public Class Property_Card_Pa_Put
    Inherits System.Web.UI.Page

    Protected WithEvents Sequence As System.Web.UI.WebControls.Label
    Protected WithEvents Borrower As System.Web.UI.WebControls.TextBox
    Protected WithEvents Address As System.Web.UI.WebControls.TextBox
    Protected WithEvents Bo_Time As System.Web.UI.WebControls.TextBox
    Protected WithEvents Ratifier As System.Web.UI.WebControls.TextBox
    Protected WithEvents butSubmit As System.Web.UI.WebControls.Button
    Protected WithEvents Form_PaPut As System.Web.UI.HtmlControls.HtmlForm

    Dim CID As Long
    Dim BorrowID As Short

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CID = Request.QueryString("CID")
        BorrowID = Request.QueryString("BorrowID")
        Sequence.Text = BorrowID
        If Not Page.IsPostBack Then Bo_Time.Text = Now.ToShortDateString()
    End Sub

    Private Sub butSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        If Borrower.Text.Trim = "" Then
            Response.Write("<Script>alert('请输入领取人')</Script>")
            Return
        End If
        If Not IsDate(Bo_Time.Text) Then
            Response.Write("<Script>alert('日期格式不对!')</Script>")
            Return
        End If
        Dim cnn As SqlClient.SqlConnection = New ClsPub().cnQuatatix
        Dim papers As New ZaltaTro.ClTo_G.Cls_GetPapers
        papers.CID = CID
        papers.Sequence = BorrowID
        Dim paper As DataTable = papers.GetPapers(cnn)
        If paper.Rows.Count = 0 OrElse Not IsDBNull(paper.Rows(0)("Borrower")) AndAlso paper.Rows(0)("Borrower") <> "" Then
            cnn.Close()
            Response.Write("<Script>alert('第" & BorrowID & "份不存在或已经借出')</Script>")
            Return
        End If
        With New Cls_AddBorrow
            .CID = CID
            .Sequence = BorrowID
            .Mode = "发放"
            .Borrower = Borrower.Text
            .Address = Address.Text
            .Bo_Time = Bo_Time.Text
            .Ratifier = Ratifier.Text
            .Description = ""
            .AddBorrow(cnn)
        End With
        With New ZaltaTro.ClTo_U.Cls_UpdatePaperState
            .CID = CID
            .Sequence = BorrowID
            .State = "已发放"
            .Description = IIf(IsDBNull(paper.Rows(0)("Description")), "", paper.Rows(0)("Description"))
            .UpdatePaperState(cnn)
        End With
        cnn.Close()
        Response.Write("<Script>window.returnValue=" & CID & ";window.close()</Script>")
        Response.End()
    End Sub
End Class
