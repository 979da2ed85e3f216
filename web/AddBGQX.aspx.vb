Imports GARRAVEXLibrary

''' <summary>
''' AddBGQX.aspx[?ID=&amp;BGQX=]: the dialog that 328's BGQXTab opens from 添加 and from a row's 修改, which no part
''' holds, written from it: a retention period added under the next number, or period ID renamed, through
''' 081's GARRAVEX_Table, with which BGQXTab lists them.
''' </summary>
Public Class AddBGQX
    Inherits System.Web.UI.Page

    Protected WithEvents Text_H As System.Web.UI.WebControls.Label
    Protected WithEvents BGQX As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents OK As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Request.QueryString("ID") <> "" Then
            Text_H.Text = "保管期限修改"
            If Not Page.IsPostBack Then BGQX.Value = Request.QueryString("BGQX")
        Else
            Text_H.Text = "增加保管期限"
        End If
    End Sub

    Private Sub OK_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.ServerClick
        If BGQX.Value.Trim = "" Then
            Response.Write("<script>alert('请输入保管期限');</script>")
            Return
        End If
        Dim DbT As New GARRAVEX_Table
        Dim ID As Integer
        If Request.QueryString("ID") <> "" Then
            ID = CInt(Request.QueryString("ID"))
        Else
            For Each r As DataRow In DbT.T_BGXQ_Get().Rows
                ID = Math.Max(ID, CInt(r("ID")))
            Next
            ID += 1
        End If
        DbT.T_BGQX_UpD(ID, BGQX.Value.Trim)
        Response.Write("<script>window.returnValue='OK';window.close();</script>")
        Response.End()
    End Sub
End Class
