''' <summary>
''' Written for 088's mail list, which its StrSubMail, ItemState, Mcount and MWcount show and nothing bound: the
''' user's mails in process of the last month, as 258's desktop reads them.
''' </summary>
Partial Public Class organization
    Protected WithEvents DataList4 As System.Web.UI.WebControls.DataList

    Private Sub BindMail(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim dt As DataTable = ProcessMail_mireMexMailBox.Waiting(Now.AddMonths(-1))
        Mcount = "共" & dt.Rows.Count & "件"
        MWcount = "," & dt.Select("ProcessState = 11").Length & "件过期未办"
        DataList4.DataSource = dt
        DataList4.DataBind()
    End Sub
End Class
