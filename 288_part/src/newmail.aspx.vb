Imports Ajax.Utility
Imports System.Data.SqlClient
Imports System.IO
Imports OpenSMTP.Mail
Imports System.Web.UI
Imports ZaltaTro
Imports System.Web
Imports GARRAVEX.UserConn

Imports System.Web.Mail
Imports GARRAVEXLibrary
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_U
Imports ZaltaTro.ClTo_A

''' <summary>
''' Web page for composing and sending an internet mail. On submit, it saves the message as an HTML
''' file in the user's send box, records the recipient fields, and stores the uploaded attachments.
''' It then sends the message over SMTP using settings read from a per-user XML configuration.
''' </summary>
Public Class ProcessMail_InterNetMail_NewMail
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents path As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents Mailto As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents CC As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents BC As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents Subject As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents Author As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents Type As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents Tag As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents FileDate As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents MjID As Global.System.Web.UI.HtmlControls.HtmlSelect

    Protected WithEvents Emy As Global.System.Web.UI.HtmlControls.HtmlSelect

    Protected WithEvents Description As Global.System.Web.UI.HtmlControls.HtmlTextArea

    Protected WithEvents TxtBox As Global.System.Web.UI.HtmlControls.HtmlTextArea

    Protected WithEvents JavaScript As Global.System.Web.UI.WebControls.Label

    Protected WithEvents ImageButton1 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' These public settings are filled by SetpubValue from the user's row in UserConfig.XML, and
    ''' Smtp reads them when sending; Mc keeps 10 unless a row is found.
    ''' </summary>
    Public Uid As Integer = 0
    Public PopServer As String = String.Empty
    Public SmtpServer As String = String.Empty
    Public MailAddress As String = String.Empty
    Public UserName As String = String.Empty
    Public UserPsw As String = String.Empty
    Public Mc As Integer = 10
    ''' <summary>
    ''' Page_Load calls this on every request, so the SMTP settings exist when the send button posts
    ''' back. If the XML file is missing or has no row for this user, the browser is sent to
    ''' MailSetUser.aspx.
    ''' </summary>
    Sub SetpubValue(ByVal Uid As Integer)
        If Not File.Exists(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML") Then
            ToSetUserConfig()
        End If
        Dim ds As New DataSet
        ds.ReadXml(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML")
        ' The filter compares UID as text, so user 5 becomes UID='5'; at most the first matching
        ' row is used.
        Dim dr As DataRow() = ds.Tables(0).Select("UID='" & Uid.ToString & "'")
        If dr.Length > 0 Then
            Uid = dr(0)("UID")
            PopServer = dr(0)("POPSer")
            SmtpServer = dr(0)("SMTPSer")
            MailAddress = dr(0)("Address")
            UserName = dr(0)("UserName")
            UserPsw = dr(0)("UserPsw")
            Mc = dr(0)("MC")
        Else
            ToSetUserConfig()
        End If
    End Sub
    Sub ToSetUserConfig()
        ' Response.Redirect with one argument ends the current response, so nothing after the call
        ' in SetpubValue or Page_Load runs.
        Response.Redirect("MailSetUser.aspx")
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim UserTable As GARRAVEXLibrary.GARRAVEX_Table
        Dim PublicObj As GARRAVEX_Public
        Dim ID As Long
        ' Registering the page type lets client script call the Ajax method GetIco.
        RegisterTypeForAjax(GetType(ProcessMail_InterNetMail_NewMail))
        UserTable = New GARRAVEXLibrary.GARRAVEX_Table
        SetpubValue(UserTable.UserUID)
        ' The form defaults are set only on the first request, so values the user typed survive
        ' the postback.
        If Not Page.IsPostBack Then
            ' GetID ends the response when the user has no send box, so the form is never filled
            ' for such a user.
            ID = GetID()
            Author.Value = UserTable.UserCName
            FileDate.Value = Now.ToShortDateString
            MjID.DataSource = UserTable.T_MiJi_Get()
            MjID.DataTextField = "Name"
            MjID.DataValueField = "MjID"
            MjID.DataBind()
            ' Selecting the last item makes the final row returned by the data source the default
            ' choice.
            MjID.SelectedIndex = MjID.Items.Count - 1
            Emy.DataSource = UserTable.T_Emy_Get()
            Emy.DataTextField = "Emergency"
            Emy.DataValueField = "Emergency"
            Emy.DataBind()
            Emy.SelectedIndex = Emy.Items.Count - 1
            ' The client function setTextValue runs before the postback, presumably to copy the
            ' editor content into a form field that the server reads as TxtBox.
            ImageButton1.Attributes.Add("onclick", "setTextValue();")
            PublicObj = New GARRAVEX_Public
            path.Value = PublicObj.P_GetPath(ID)
            ' A MailTo query value pre-fills the To field, for example when replying from another
            ' page.
            Mailto.Value = Request.QueryString("MailTo")
        End If
    End Sub

    ''' <summary>
    ''' Looks up the system parameter "gSend" followed by the operator's UID, so UID 12 reads
    ''' gSend12. A Nothing or empty value maps to 0, meaning no send box. Any other value goes
    ''' through CLng, which throws if it is not numeric. The connection taken from ClsPub is closed
    ''' right after the read.
    ''' </summary>
    Private Function GetMailBoxId() As Long
        Dim Home As New ClsPub
        With Home
            Dim cnQuatatix As SqlConnection
            Dim Cls_GetSysPara As Cls_GetSysPara
            Dim gSendboxId As String
            cnQuatatix = .cnQuatatix
            Cls_GetSysPara = New Cls_GetSysPara
            Cls_GetSysPara.SysPara = "g" & "Send" & CStr(.Gca.OperationUid)
            gSendboxId = Cls_GetSysPara.GetSysPara(cnQuatatix)
            cnQuatatix.Close()
            If gSendboxId Is Nothing Then
                GetMailBoxId = 0
            ElseIf IsDBNull(gSendboxId) Then
                GetMailBoxId = 0
            ElseIf gSendboxId = "" Then
                GetMailBoxId = 0
            Else
                GetMailBoxId = CLng(gSendboxId)
            End If
        End With
    End Function
    ''' <summary>
    ''' A result of 0 writes a script that alerts and closes the window, and Response.End stops the
    ''' request. Callers therefore only ever receive a non-zero ID.
    ''' </summary>
    Function GetID() As Long
        Dim ID As Long
        Dim Publicobj As GARRAVEX_Public
        ID = GetMailBoxId()
        If ID = 0 Then
            Response.Write("<script>alert('你没有发件箱!');window.close();</script>")
            Response.End()
        End If
        GetID = ID
    End Function
    ''' <summary>
    ''' Creates the catalog entry for the mail as an .htm file inside folder CID. The body comes
    ''' from the raw posted TxtBox value together with the uploaded files. The new item ID it
    ''' returns is the key that Otherfield and Upatt attach their data to.
    ''' </summary>
    Function NewFile(ByVal CID As Long) As Long
        Dim FileAdd As New GARRAVEXLibrary.GARRAVEX_Add_File
        FileAdd.Cat_Subject = Subject.Value
        FileAdd.Cat_Suffix = ".htm"
        FileAdd.Cat_ToFolderID = CID
        FileAdd.Catalog.Author = Author.Value '作者
        FileAdd.Catalog.FileDate = FileDate.Value '日期
        FileAdd.Catalog.MjID = MjID.Value '秘密 
        FileAdd.Catalog.Emergency = Emy.Value   '缓急 
        FileAdd.Catalog.Tag = Tag.Value '标签 
        FileAdd.Catalog.Description = Description.Value '摘要 
        NewFile = FileAdd.AF_NewFile_Html(Request("TxtBox"), Request.Files)
    End Function
    ''' <summary>
    ''' Writes the To, CC and BCC strings as three extra fields on item Id. One object and one
    ''' connection are reused, with Name and Value changed before each update, and the connection is
    ''' closed after the third.
    ''' </summary>
    Sub Otherfield(ByVal Id As Long)
        Dim cnQuatatix As SqlConnection
        Dim UserObj As GARRAVEX.UserConn.UserConn
        Dim o_Otherfield As ClTo_U.Cls_UpdateOtherField
        o_Otherfield = New ClTo_U.Cls_UpdateOtherField
        UserObj = New UserConn
        cnQuatatix = UserObj.GetSqlDBconn
        o_Otherfield.CID = Id
        o_Otherfield.OperationUid = UserObj.UserUID
        o_Otherfield.Password = UserObj.UserPsw
        o_Otherfield.Name = "收件人"
        o_Otherfield.OfType = "1"
        o_Otherfield.SubItems = "0"
        o_Otherfield.Value = Mailto.Value
        o_Otherfield.UpdateOtherField(cnQuatatix)
        o_Otherfield.Name = "抄送"
        o_Otherfield.OfType = "1"
        o_Otherfield.SubItems = "0"
        o_Otherfield.Value = CC.Value
        o_Otherfield.UpdateOtherField(cnQuatatix)
        o_Otherfield.Name = "密送"
        o_Otherfield.OfType = "1"
        o_Otherfield.SubItems = "0"
        o_Otherfield.Value = BC.Value
        o_Otherfield.UpdateOtherField(cnQuatatix)
        cnQuatatix.Close()
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetIco(ByVal Suffix As String) As String
        ' Returns an icon path for a file suffix at size "16"; it is exposed to client script
        ' through the Ajax attribute.
        Dim GC As New GARRAVEX_GetCreat
        GetIco = GC.GetSufImgPath(Suffix, 0, 0, 0, "", "16", False)
    End Function

    ''' <summary>
    ''' The order matters: the file must exist before its fields and attachments can reference its
    ''' ID. Sending comes last so the stored copy is complete even if SMTP fails.
    ''' </summary>
    Protected Sub ImageButton1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton1.ServerClick
        Dim ID As Long
        ID = NewFile(GetID)
        Otherfield(ID)
        Upatt(ID)
        Smtp()
        ' This runs only when sending fails, because a successful Smtp call already ended the
        ' response.
        Response.Write("<script>parent.close();</script>")
        Response.End()
    End Sub


    ''' <summary>
    ''' For each upload with a file name, this registers an attachment record under ItemID. It then
    ''' stores the file bytes keyed by the Sequence value from the first returned row. Empty file
    ''' inputs are skipped.
    ''' </summary>
    Public Sub Upatt(ByVal ItemID As Long)
        Dim UserObj As New UserConn
        Dim cnQuatatix As SqlClient.SqlConnection
        Dim FAdd As ClTo_A.Cls_AddFile_Ext
        Dim Blob() As Byte
        Dim Dt As DataTable
        Dim FileName, FileSuf As String
        cnQuatatix = UserObj.GetSqlDBconn
        For C As Integer = 0 To Request.Files.Count - 1
            If Request.Files(C).FileName <> "" Then
                FileName = IO.Path.GetFileNameWithoutExtension(Request.Files(C).FileName)
                FileSuf = IO.Path.GetExtension(Request.Files(C).FileName)
                FAdd = New Cls_AddFile_Ext
                FAdd.OperationUid = UserObj.UserUID
                FAdd.Password = UserObj.UserPsw
                FAdd.CID = ItemID
                FAdd.Subject = FileName
                FAdd.FileDate = FileDate.Value
                FAdd.Size = Request.Files(C).ContentLength
                FAdd.Suffix = FileSuf
                Dt = FAdd.AddFile_Ext(cnQuatatix)
                ID = Dt.Rows(0)("Sequence")
                Dim stream As IO.Stream = Request.Files(C).InputStream
                ' The upper bound is Length - 1, so a 1000-byte file gets indexes 0 to 999,
                ' exactly its size.
                ReDim Blob(stream.Length - 1)
                ' Reading starts from the beginning whatever position earlier readers left the
                ' stream at.
                stream.Position = 0
                stream.Read(Blob, 0, stream.Length)
                stream = Nothing
                ' The target string combines the table name with the new sequence, for example
                ' "Files_Ext,7".
                ClToMod.rsToBin(Blob, ItemID, FAdd.OperationUid, FileSuf, "Files_Ext," & ID, cnQuatatix, "", 0)
            End If
        Next
        cnQuatatix.Close()
    End Sub


    ''' <summary>
    ''' Builds the message from the configured address and the user's display name. The HTML body is
    ''' the posted TxtBox value, encoded as gb2312. The message is sent through the configured SMTP
    ''' server with the stored credentials.
    ''' </summary>
    Public Sub Smtp()
        Dim Add As String
        Dim UserObj As New UserConn
        Dim FromAdd As New OpenSMTP.Mail.EmailAddress(MailAddress, UserObj.UserCName)
        Dim Message As New OpenSMTP.Mail.MailMessage()
        Message.From = FromAdd
        Message.Subject = Subject.Value
        Message.Body = ""
        Message.HtmlBody = Request("TxtBox")
        Message.Charset = "gb2312"


        Dim SendTo As EmailAddress
        Message.To.Clear()

        For Each Add In Split(Mailto.Value, ",")
            If Add.Trim <> "" Then
                SendTo = New OpenSMTP.Mail.EmailAddress(Add)
                Message.To.Add(SendTo)
            End If
        Next

        Dim BCC As EmailAddress
        Message.BCC.Clear()

        For Each Add In Split(BC.Value, ",")
            If Add.Trim <> "" Then
                BCC = New OpenSMTP.Mail.EmailAddress(Add)
                Message.BCC.Add(BCC)
            End If
        Next

        Dim CCC As EmailAddress
        Message.CC.Clear()
        For Each Add In Split(CC.Value, ",")
            If Add.Trim <> "" Then
                CCC = New OpenSMTP.Mail.EmailAddress(Add)
                Message.CC.Add(CCC)
            End If
        Next

        '添加附件
        Dim file As OpenSMTP.Mail.Attachment
        Dim FileName As String
        Dim i As Integer
        For i = 0 To Request.Files.Count - 1
            If Request.Files(i).FileName <> "" Then
                ' Upatt has already read these streams to the end, so without this rewind the
                ' attachments would be sent empty.
                Request.Files(i).InputStream.Position = 0 '重启流中数据读取位置
                FileName = IO.Path.GetFileName(Request.Files(i).FileName)
                file = New Attachment(Request.Files(i).InputStream, FileName)
                Message.Attachments.Add(file)
            End If
        Next

        ' The port is fixed at 25, and the user name and password come from the XML configuration.
        Dim smtp As OpenSMTP.Mail.Smtp = New OpenSMTP.Mail.Smtp(SmtpServer, 25)
        smtp.Username = UserName
        smtp.Password = UserPsw
        Try
            smtp.SendMail(Message)
            Response.Write("<script>alert('邮件发送成功');</script>")
            Response.Write("<script>window.close();</script>")
            ' Response.End raises ThreadAbortException, which the first Catch absorbs so that a
            ' success does not reach the failure alert. The runtime re-raises that exception, so
            ' the response still ends.
            Response.End()
        Catch ex As Global.System.Threading.ThreadAbortException
        Catch ex As Exception
            ' After a failure, control returns to ImageButton1_ServerClick, which then closes the
            ' parent window.
            Response.Write("<script>alert('邮件发送失败!请检查你的邮箱设置!');</script>")
        End Try
    End Sub

End Class
