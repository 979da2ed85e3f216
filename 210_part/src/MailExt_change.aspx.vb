Imports GARRAVEX.ProcessMail
Imports Ajax
Imports ZaltaTro
Imports System.IO

Partial Class ProcessMail_MailExt_change
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaces the stored file of one mail attachment chosen by the ItemID, BatchX and SequenceX
    ''' query values. The page first redirects to itself to gain a new GUID as UploadID, then shows
    ''' the attachment's subject and date. The button starts client progress, writes the posted
    ''' stream into Mail_Attach, and tells the parent dialog to resubmit and close.
    ''' </summary>
    Public UploadID As String
    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Dim dt As DataTable
        ' An empty file name means nothing was chosen, so the attachment stays unchanged.
        If file.PostedFile.FileName = "" Then
            Return
        End If
        Dim M As New MailBase
        Dim fStream As System.IO.Stream = file.PostedFile.InputStream
        dt = M.GetMail_Attach(Convert.ToInt64(Request.QueryString("ItemID")), CInt(Request.QueryString("BatchX")), CInt(Request.QueryString("SequenceX")))
        Dim ItemX As Integer = Convert.ToInt64(dt.Rows(0)("Id"))
        Dim DotIndex As Integer = file.PostedFile.FileName.LastIndexOf(".")
        ' The extension keeps its dot: "a.b.pdf" gives ".pdf", and a name without a dot gives an
        ' empty extension.
        Dim ExtendName As String = If(DotIndex < 0, "", file.PostedFile.FileName.Substring(DotIndex))
        Dim conn = M.GetSqlDBconn
        ClToMod.rsToBin(fStream, ItemX, M.UserUID, ExtendName, "Mail_Attach", conn, "", CShort(Request.QueryString("SequenceX")))
        conn.Close()
        Response.Write("<script>parent.GetdialogArguments().document.getElementById('Submit').click();parent.closeWin();</script>")
        Response.End()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Utility.RegisterTypeForAjax(GetType(AjaxProgress))
        UploadID = Request.Item("UploadID")
        If UploadID Is Nothing Then
            ' Passing True ends the response, so the rest of the load runs only once UploadID is
            ' present.
            Response.Redirect("~/ProcessMail/MailExt_change.aspx?" & "ItemID=" & Request.QueryString("ItemID") & "&BatchX=" & Request.QueryString("BatchX") & "&SequenceX=" & Request.QueryString("SequenceX") & "&UploadID=" & Guid.NewGuid.ToString, True)
        End If

        Button1.Attributes.Add("Onclick", "startprogress();")

        If Page.IsPostBack Then
        Else
            Dim M As New MailBase
            Dim dt As DataTable
            dt = M.GetMail_Attach(Convert.ToInt64(Request.QueryString("ItemID")), CInt(Request.QueryString("BatchX")), CInt(Request.QueryString("SequenceX")))
            Subjecttext.Text = Server.HtmlEncode(CStr(dt.Rows(0)("Subject")))
            Fdatetext.Text = CDate(dt.Rows(0)("FileDate")).ToLongDateString
        End If

    End Sub
End Class
