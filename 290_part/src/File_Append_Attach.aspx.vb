Partial Public Class File_Append_Attach
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Set in Page_Load from TypeX, either the mail label or the attachment label, and Protected so
    ''' the page markup can read it.
    ''' </summary>
    Protected TypeCN As String
    Private datat As DataTable
    Private ItemID As Long
    Private BatchX As Short
    Private SequenceX As Short
    Private TypeX As String
    Public UploadID As String


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Query values are converted implicitly to Long or Short, so a non-numeric or out-of-range
        ' value throws here; a missing value leaves the field at its default.
        If Request.QueryString("ItemID") <> "" Then
            ItemID = Request.QueryString("ItemID")
        End If
        If Request.QueryString("BatchX") <> "" Then
            BatchX = Request.QueryString("BatchX")
        End If
        If Request.QueryString("Sequence") <> "" Then
            SequenceX = Request.QueryString("Sequence")
        End If
        If Request.QueryString("TypeX") <> "" Then
            TypeX = Request.QueryString("TypeX")
        End If

        Ajax.Utility.RegisterTypeForAjax(GetType(AjaxProgress))

        UploadID = Request("UploadID")
        ' With no UploadID, the request is sent back with the same query values plus a fresh GUID;
        ' passing True ends this response, so nothing below runs on that request.
        If UploadID Is Nothing Then
            Response.Redirect("~/TWInfoManagement/Append_Attach.aspx?ItemID=" + Request.QueryString("ItemID") + "&BatchX=" + Request.QueryString("BatchX") + "&TypeX=" + Request.QueryString("TypeX") + "&Sequence=" + Request.QueryString("Sequence") + "&UploadID=" + Guid.NewGuid().ToString, True)
        End If

        If TypeX = "Mail" Then
            TypeCN = "邮件"
        Else
            TypeCN = "附件"
        End If
        filedate.Text = Date.Now.ToShortDateString
        ' The upload is stored only on postback; the first GET only fills the form.
        If Me.Page.IsPostBack Then
            updata(TypeX)
        End If
    End Sub


    Public Sub updata(ByVal type As String)
        Dim myUserConn As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim MyCn As SqlClient.SqlConnection = myUserConn.U_GetSqlDBconn
        Dim toID As Long
        ' Int(8999 * Rnd() + 1000) gives 1000 through 9998, since Rnd is below 1; only the Mail
        ' branch replaces it, with BatchX.
        Dim toBatch As Short = Int(8999 * Rnd() + 1000)

        Dim Subjectx As String
        If subject.Text <> "" Then
            Subjectx = subject.Text
        Else
            Subjectx = file.PostedFile.FileName.Substring(file.PostedFile.FileName.LastIndexOf("\") + 1)
            If Subjectx.LastIndexOf(".") >= 0 Then Subjectx = Left(Subjectx, Subjectx.LastIndexOf("."))
        End If

        Dim FileStream As System.IO.Stream = file.PostedFile.InputStream
        Dim fSuffix As String = ""
        ' The suffix keeps its dot (".pdf") and stays empty when the name has no dot.
        If file.PostedFile.FileName.LastIndexOf(".") >= 0 Then fSuffix = file.PostedFile.FileName.Substring(file.PostedFile.FileName.LastIndexOf("."))
        Dim tableName As String

        Select Case type
            Case "Mail"
                Dim MailAttachX As New ZaltaTro.ClTo_A.Cls_AddMail_Attach
                With MailAttachX
                    .OperationUid = myUserConn.UserUID
                    .Password = myUserConn.UserPsw
                    .CID = ItemID
                    .Subject = Subjectx
                    .FileDate = filedate.Text
                    .Size = FileStream.Length
                    .Suffix = fSuffix
                    .Batch = BatchX
                    datat = .AddMail_Attach(MyCn)
                    ' Reads the first row of the returned table, so an empty table throws here.
                    toID = datat.Rows(0).Item("ID")
                    toBatch = BatchX
                    tableName = "Mail_Attach"
                    ZaltaTro.ClToMod.rsToBin(FileStream, toID, .OperationUid, fSuffix, tableName, MyCn, "", 0)
                End With
            Case "File"
                Dim FileExtX As New ZaltaTro.ClTo_A.Cls_AddFile_Ext
                With FileExtX
                    .OperationUid = myUserConn.UserUID
                    .Password = myUserConn.UserPsw
                    .CID = ItemID
                    .Subject = Subjectx
                    .FileDate = filedate.Text
                    .Size = FileStream.Length
                    .Suffix = fSuffix
                    datat = .AddFile_Ext(MyCn)
                    ' For files the key is the new row's Sequence, and rsToBin is given ItemID
                    ' plus that sequence instead of a row ID as in the Mail branch.
                    toID = datat.Rows(0).Item("Sequence")
                    tableName = "Files_Ext"
                    ZaltaTro.ClToMod.rsToBin(FileStream, ItemID, .OperationUid, fSuffix, "Files_Ext", MyCn, toID, , toID)
                End With
        End Select

        MyCn.Close()
        ' toID stays 0 when type is neither "Mail" nor "File", so no refresh script is written and
        ' the page renders normally.
        If toID > 0 Then
            Response.Write("<Script>parent.refreshPgee();</Script>")
            Response.End()
        End If
    End Sub

End Class
