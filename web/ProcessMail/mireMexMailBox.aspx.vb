''' <summary>
''' Written for 170's 返回 (no part holds it): the user's process mail box, the mails waiting for him (ZaltaTro's
''' GetUserProcessing, as 258's desktop lists them), each opened by 193's MailView_new.aspx; 170 beside it.
''' </summary>
Public Class ProcessMail_mireMexMailBox
    Inherits System.Web.UI.Page
    Protected WithEvents MailRows As System.Web.UI.WebControls.Literal

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Rows As New System.Text.StringBuilder
        For Each Row As DataRow In Waiting(New Date(1900, 1, 1)).Rows
            Rows.AppendFormat("<tr><td>{0}</td><td><a href='MailView_new.aspx?CID={1}&BatChID={2}&MailID={3}&Sequence={4}' target='_blank'>{5}</a></td><td>{6}</td><td>{7}</td></tr>", _
                Server.HtmlEncode(Row("Process").ToString), Row("CID"), Row("Batch"), Row("MailID"), Row("Sequence"), _
                Server.HtmlEncode(Row("description").ToString), CDate(Row("MailToTime")).ToString("yyyy-MM-dd HH:mm"), IIf(Row("ProcessState").ToString = "11", "已过期", ""))
        Next
        MailRows.Text = Rows.ToString
    End Sub

    ''' <summary>The user's mails in process (step in progress or overdue) sent since StartDate.</summary>
    Friend Shared Function Waiting(ByVal StartDate As Date) As DataTable
        Dim User As New GARRAVEX.UserConn.UserConn
        Dim Processing As New ZaltaTro.ClTo_G.Cls_GetUserProcessing
        Processing.OperationUid = User.UserUID
        Processing.Password = User.UserPsw
        Processing.Para = 1
        Processing.StartDate = StartDate
        Processing.EndDate = Now
        Dim cn As System.Data.SqlClient.SqlConnection = User.GetSqlDBconn
        Waiting = Processing.GetUserProcessing(cn)
        cn.Close()
    End Function
End Class
