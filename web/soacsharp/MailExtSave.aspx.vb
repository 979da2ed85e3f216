''' <summary>
''' Written for the document control of 128 PdfRead, 220 WordReadOnly and 267 ExcelEdit, whose SaveDocURL it is
''' (no part holds it): the edited attachment ItemID/BatchX/SequenceX of a process mail, posted as a file, stored
''' over the attachment's content as 210's MailExt_change stores a new upload.
''' </summary>
Partial Public Class soacsharp_MailExtSave
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim M As New GARRAVEX.ProcessMail.MailBase
        Dim dt As DataTable = M.GetMail_Attach(CLng(Request.QueryString("ItemID")), CShort(Request.QueryString("BatchX")), CShort(Request.QueryString("SequenceX")))
        If Request.Files.Count = 0 OrElse dt.Rows.Count = 0 Then
            Response.Write("保存失败：没有收到文档或附件不存在")
            Response.End()
        End If
        Dim conn As System.Data.SqlClient.SqlConnection = M.GetSqlDBconn
        ZaltaTro.ClToMod.rsToBin(Request.Files(0).InputStream, CLng(dt.Rows(0)("Id")), M.UserUID, CStr(dt.Rows(0)("Suffix")), "Mail_Attach", conn, "", CShort(Request.QueryString("SequenceX")))
        conn.Close()
        Response.Write("保存成功")
        Response.End()
    End Sub
End Class
