' Stores an uploaded file as a mail attachment for the item and batch named in the query string,
' then refreshes the parent dialog and closes this window. Page_Load first makes sure the URL
' carries an UploadID, and wires the submit button to start the client progress display. On
' submit, AddMailExt inserts the attachment record, then writes the file's bytes against the new
' row ID over the same connection.
Imports ZaltaTro.ClToMod, ZaltaTro.ClTo_A

Public Class ProcessMail_MailExt_Add
    Inherits System.Web.UI.Page
    Public UploadID As String

    Protected Sub Submit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Submit.Click

        ' Does nothing when no file was chosen; ItemID and BatchX are implicitly converted to Long
        ' and Integer.
        If Me.file.PostedFile.FileName <> "" Then
            AddMailExt(Request.QueryString("ItemID"), Request.QueryString("BatchX"))
        End If
    End Sub

    Sub AddMailExt(ByVal Cid As Long, ByVal Batch As Integer)
        Dim AddMailAttachObj As New Cls_AddMail_Attach
        Dim userconn As New GARRAVEX.UserConn.UserConn
        Dim FileStr As System.IO.Stream = Me.file.PostedFile.InputStream
        Dim dotPos As Integer = Me.file.PostedFile.FileName.LastIndexOf(".")
        ' The suffix keeps its dot: "C:\docs\report.final.pdf" gives ".pdf".
        Dim suffix As String = IIf(dotPos = -1, "", Me.file.PostedFile.FileName.Substring(Math.Max(dotPos, 0)))
        ' With no backslash the index is -1+1=0, so the whole name is kept; the next line then
        ' strips the extension, giving "report.final".
        Dim fileName As String = Me.file.PostedFile.FileName.Substring(Me.file.PostedFile.FileName.LastIndexOf("\") + 1)
        fileName = Left(fileName, IIf(fileName.LastIndexOf(".") = -1, fileName.Length, fileName.LastIndexOf(".")))

        With AddMailAttachObj
            .OperationUid = userconn.UserUID
            .Password = userconn.UserPsw
            .CID = Cid
            .Subject = IIf(Me.subject.Text <> String.Empty, Me.subject.Text, fileName)
            .FileDate = IIf(Me.filedate.Text <> "", Me.filedate.Text, Now)
            .Size = FileStr.Length
            .Suffix = suffix
            .Batch = Batch
            Dim sqlconnObj As SqlClient.SqlConnection = userconn.GetSqlDBconn
            Try
                Dim DtResult As DataTable = .AddMail_Attach(sqlconnObj)
                ' The new row's ID links the stored file bytes to the attachment record.
                Dim newRowID As Long = DtResult.Rows(0).Item("ID")
                rsToBin(FileStr, newRowID, .OperationUid, suffix, "Mail_Attach", sqlconnObj, "", 0)
            Finally
                ' Runs even if the insert or the byte write throws.
                sqlconnObj.Close()
            End Try
            ' Response.End stops the page once the script is written.
            Response.Write("<script>parent.GetdialogArguments().document.getElementById('Submit').click();parent.closeWin();</script>")
            Response.End()
        End With
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Ajax.Utility.RegisterTypeForAjax(GetType(AjaxProgress))
        UploadID = Request("UploadID")
        ' Without an UploadID, the page reloads itself with a fresh GUID and the same ItemID and
        ' BatchX.
        If UploadID Is Nothing Then
            Response.Redirect("~/ProcessMail/MailExt_Add.aspx?ItemID=" & Request.QueryString("ItemID") & "&BatchX=" & Request.QueryString("BatchX") & "&UploadID=" & Guid.NewGuid.ToString, True)
        End If

        Submit.Attributes.Add("Onclick", "startprogress();")

    End Sub
End Class
