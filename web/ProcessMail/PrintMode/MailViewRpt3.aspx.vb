''' <summary>
''' Written for 321's 打印3 (no part holds it), the print mode it offers for an HTML file: the file's page, then
''' print mode 1's sheet of the batch BID.
''' </summary>
Public Class MailViewRpt3
    Inherits MailViewRpt1
    Protected WithEvents FileBody As System.Web.UI.WebControls.Literal

    Protected Sub Page_LoadBody(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim User As New GARRAVEX.UserConn.UserConn
        Dim Content As New ZaltaTro.ClTo_G.Cls_GetFileContent
        Content.CID = CLng(Request.QueryString("CID"))
        Content.ID = 0
        Content.TableName = "Files"
        Content.OperationUid = User.UserUID
        Content.Password = User.UserPsw
        Dim cn As System.Data.SqlClient.SqlConnection = User.GetSqlDBconn
        Dim dt As DataTable = Content.GetFileContent(cn)
        cn.Close()
        If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("Content")) Then
            FileBody.Text = System.Text.Encoding.GetEncoding("gb2312").GetString(CType(dt.Rows(0)("Content"), Byte()))
        End If
    End Sub
End Class
