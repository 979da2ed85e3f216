Imports System.Text
Imports System.IO
Imports System.Data
Imports OpenPOP
Imports OpenPOP.MIMEParser
Imports Ajax
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls.Login
Imports System.Web.UI.WebControls.CreateUserWizard
Imports System.Web.Mail
Imports GARRAVEX.UserConn

Partial Public Class ProcessMail_InterNetMail_ReadMail
    Inherits System.Web.UI.Page
#Region "Á≥ªÁªüÂèòÈáè"
    ''' <summary>
    ''' These defaults stand until SetpubValue copies the matching row of UserConfig.XML into the
    ''' fields; GetConnect then gets PopServer, UserName and UserPsw from OpenMail.
    ''' </summary>
    Public Uid As Integer = 0
    Public PopServer As String = String.Empty
    Public SmtpServer As String = String.Empty
    Public MailAddress As String = String.Empty
    Public UserName As String = String.Empty
    Public UserPsw As String = String.Empty
    Public Mc As Integer = 10
#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ICUserConn As New GARRAVEX.UserConn.UserConn

        ' The configuration must be loaded before OpenMail runs, because OpenMail connects with
        ' the fields that SetpubValue fills.
        SetpubValue(ICUserConn.UserUID)

        OpenMail()
    End Sub
    Public Sub SetpubValue(ByVal Uid As Integer)
        ' With no configuration file there is nothing to read, so the user is sent to the setup
        ' page; Response.Redirect ends the request there, so ReadXml is never reached.
        If File.Exists(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML") = False Then
            ToSetUserConfig()
        End If

        Dim MyDataSet As New DataSet
        MyDataSet.ReadXml(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML")

        ' Uid is an Integer, so the quoted value in the filter is always digits; a UID with no row
        ' leads to the same redirect as a missing file.
        Dim rows() As DataRow = MyDataSet.Tables(0).Select("UID='" & Uid.ToString & "'")

        If rows.Length > 0 Then
            Uid = rows(0).Item("UID")
            PopServer = rows(0).Item("POPSer")
            SmtpServer = rows(0).Item("SMTPSer")
            MailAddress = rows(0).Item("Address")
            UserName = rows(0).Item("UserName")
            UserPsw = rows(0).Item("UserPsw")
            Mc = rows(0).Item("MC")
        Else
            ToSetUserConfig()
        End If
    End Sub
    Public Sub ToSetUserConfig()
        Response.Redirect("MailSetUser.aspx")
    End Sub
    ''' <summary>
    ''' Returns an authenticated client, or Nothing on any failure; callers must test for Nothing
    ''' before use.
    ''' </summary>
    Private Function GetConnect(ByVal PopSer As String, ByVal UserName As String, ByVal uPsw As String) As OpenPOP.POP3.POPClient
        Dim client As POP3.POPClient
        Try
            client = New POP3.POPClient

            ' Setup up the client

            client.ReceiveContentSleepInterval = 1
            client.WaitForResponseInterval = 10
            ' Both timeouts are in milliseconds: 900000 ms is 15 minutes.
            client.SendTimeOut = 900000
            client.ReceiveTimeOut = 900000

            ' Port 110 is the standard plain POP3 port.
            client.Connect(PopSer, 110)

            client.Authenticate(UserName, uPsw)

            Return client
        Catch ex As Exception
            ' A failed Authenticate leaves an open connection, so it is closed here; errors from
            ' that close are ignored so that Nothing is still returned.
            If client IsNot Nothing Then
                Try
                    client.Disconnect()
                Catch
                End Try
            End If
            Return Nothing
        End Try
    End Function

    Public Sub OpenMail()
        ' The query value is converted to Integer, so a non-numeric Id fails here; i is reused
        ' later as the attachment loop counter once the message has been fetched.
        Dim i As Integer = Request.QueryString("Id")
        Dim client As OpenPOP.POP3.POPClient = GetConnect(PopServer, UserName, UserPsw)
        Dim msg As OpenPOP.MIMEParser.Message
        Dim attachment As OpenPOP.MIMEParser.Attachment
        Dim AttCount As Integer
        Dim DecodeBytes() As Byte
        Dim FileName As String
        Dim Att_FS As FileStream
        Dim AddFile As AddFile
        Dim AttText As String
        Dim TempDir As String
        ' An early exit here also keeps the Finally block below from calling Disconnect on
        ' Nothing.
        If client Is Nothing Then
            LabelText.Text = "连接失败,请检查设置"
            Exit Sub
        End If
        Try
        msg = client.GetMessage(i, False)

        LabelSubject.Text = Server.HtmlEncode(msg.Subject)

        FormMail.Text = Server.HtmlEncode("" & msg.From & "," & msg.FromEmail & "")

        DateTime.Text = msg.Date
        ' The last entry of MessageBody is the one shown; it is HTML-encoded before any line
        ' breaks are added.
        LabelText.Text = Server.HtmlEncode(msg.MessageBody.Item(msg.MessageBody.Count - 1))

        ' For a ContentType of "text/plain", the text before "/" is "text", so carriage returns
        ' become <br>; this runs after encoding, so the inserted tags stay markup.
        If UCase(Left(msg.ContentType, msg.ContentType.IndexOf("/"))) = "TEXT" Then
            LabelText.Text = LabelText.Text.Replace(Chr(13), "<br>")
        Else
            LabelText.Text = LabelText.Text
        End If

        AttCount = 0
        AttText = "<table>"
        For i = 0 To msg.AttachmentCount - 1
            attachment = msg.Attachments(i)
            If attachment.NotAttachment = False Then '„ÄåÈô§ÈùûÊòØÊúâBOUNDARYÁöÑFILEÔºåË¶Å‰∏çÁÑ∂‰ªÄ‰πàMSGÔºåSMIMEÔºåSIGNATURE‰πüÊ†áÁ§∫ÂÜôÊàêATTACHMENT
                AddFile = New AddFile

                Try
                    ' Bytes come from the first source that works: RawBytes, then
                    ' DecodedAttachment when it is not empty, then the raw text in the system
                    ' default encoding, which is also used if any of these throws.
                    If attachment.InBytes = True Then
                        DecodeBytes = attachment.RawBytes
                    ElseIf attachment.DecodedAttachment.Length > 0 Then
                        DecodeBytes = attachment.DecodedAttachment
                    Else
                        If attachment.ContentType.ToLower = "message/rfc822".ToLower Then
                            DecodeBytes = System.Text.Encoding.Default.GetBytes(attachment.RawAttachment)
                        Else
                            DecodeBytes = System.Text.Encoding.Default.GetBytes(attachment.RawAttachment)
                        End If

                    End If
                Catch ex As Exception
                    DecodeBytes = System.Text.Encoding.Default.GetBytes(attachment.RawAttachment)
                End Try

                ' The name falls back from ContentFileName to ContentDescription to ContentID.
                FileName = attachment.ContentFileName

                If attachment.ContentFileName = "" Then
                    FileName = attachment.ContentDescription
                End If

                If FileName = "" Then
                    FileName = attachment.ContentID
                End If

                ' GetFileName drops any directory part, so a name such as "..\x\a.txt" becomes
                ' "a.txt" and the file stays inside its own temp folder.
                FileName = Path.GetFileName(FileName)

                ' Each attachment in a folder of its own: FileTemp's web.config serves the files as they are, and an attachment
                ' named web.config rules no other attachment's folder.
                TempDir = Guid.NewGuid().ToString("N")
                Directory.CreateDirectory(Request.PhysicalApplicationPath & "FileTemp/" & TempDir)
                Att_FS = File.Create(Request.PhysicalApplicationPath & "FileTemp/" & TempDir & "/" & FileName)
                Att_FS.Write(DecodeBytes, 0, DecodeBytes.Length)
                Att_FS.Close()
                AttCount = AttCount + 1
                ' In the link the name is URL-escaped and then HTML-encoded, so "a b&c.txt"
                ' becomes "a%20b%26c.txt"; the visible text is only HTML-encoded.
                AttText = AttText & "<tr><td><img src='" & GetIco(Path.GetExtension(FileName)) & "'><a href=""../../FileTemp/" & TempDir & "/" & Server.HtmlEncode(Uri.EscapeDataString(FileName)) & """ target='_blank'>" & Server.HtmlEncode(FileName) & "</a></td></tr>"
            End If
        Next
        AttText = AttText & "</table>"
        Att.Text = AttText
        ' AttCount counts only files that were written, so the attachment area is hidden when
        ' every part was a non-attachment.
        If AttCount = 0 Then
            MailAtt.Visible = False
        Else
            MailAtt.Visible = True
        End If

        Finally
        ' Disconnect runs whether display succeeds or throws, so every connection opened by
        ' GetConnect is released.
        client.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' The attribute exposes GetIco to client script through the Ajax library with read-write
    ''' session access; OpenMail also calls it on the server with an extension such as ".pdf" to get
    ''' the icon path for each link.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetIco(ByVal Suffix As String) As String

        Dim ICDBC_GetCreat As New GARRAVEXLibrary.GARRAVEX_GetCreat
        Return ICDBC_GetCreat.GetSufImgPath(Suffix, 0, 0, 0, "", "16", False)
    End Function
End Class
