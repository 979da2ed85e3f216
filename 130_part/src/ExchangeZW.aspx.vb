Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient


Imports Ajax
Imports UpLoad_IHttpModule
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports GARRAVEXLibrary
Imports GARRAVEX.UserFace
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClToMod

''' <summary>
''' Code-behind page for uploading one file against an item. Its file-input postback goes to
''' Button1_Click, and client script can poll Getprogess for upload progress.
''' </summary>
Public Class File_ExchangeZW
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Typetext As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Subjecttext As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Fdatetext As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Set on every request from the UploadID request value. Page_Load makes sure the page never
    ''' continues without one, so progress can be tracked per upload.
    ''' </summary>
    Public UploadID As String
#Region "页初始"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '需要重新声明每页缓存问题
        Response.Buffer = True
        ' An expiry time in the past, together with the no-cache headers below, keeps browsers and
        ' proxies from serving a stored copy of this page.
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        '需要重新声明每页缓存问题end

        Utility.RegisterTypeForAjax(GetType(File_ExchangeZW))
        UploadID = Request("UploadID")
        If UploadID Is Nothing Then
            ' Reloads the same page, carrying ItemID, BatchX, TypeX and SequenceX along with a
            ' fresh GUID as UploadID. The True ends this response, so the rest of Page_Load only
            ' runs once an UploadID is present.
            Response.Redirect("~/File/ExchangeZW.aspx?ItemID=" & Request.QueryString("ItemID") & "&BatchX=" & Request.QueryString("BatchX") & "&TypeX=" & Request.QueryString("TypeX") & "&SequenceX=" & Request.QueryString("SequenceX") & "&UploadID=" & Guid.NewGuid().ToString(), True)

        End If
        ' The postback is started from script first. The button is then disabled so a second click
        ' cannot submit again, and startprogress is called on the client.
        Button1.Attributes.Add("onclick", Page.ClientScript.GetPostBackEventReference(Button1, "Click") + ";this.disabled=true; this.value='提交中...';startprogress();")
        ' Labels are filled only on the first request. On postback they keep their text from view
        ' state.
        If Me.IsPostBack = False Then
            '           动态加载
            labletext()
        End If

    End Sub
    ''' <summary>
    ''' Reads the catalog for ItemID and fills the subject, date and type labels. It relies on at
    ''' least one row coming back, because Rows(0) throws on an empty table.
    ''' </summary>
    Public Sub labletext()
        Dim fd_FileDirectoryTable As DataTable
        Dim fd_GARRAVEX_File As New GARRAVEX_File

        fd_FileDirectoryTable = fd_GARRAVEX_File.P_GetCatalog(Convert.ToInt64(Request.QueryString("ItemID")))
        Me.Subjecttext.Text = fd_FileDirectoryTable.Rows(0).Item("Subject")
        Me.Fdatetext.Text = FormatDateTime(fd_FileDirectoryTable.Rows(0).Item("FileDate"), DateFormat.ShortDate)
        Dim TypeX As String
        Dim Sequence As Integer
        Dim TypeName As String
        TypeX = Request.QueryString("TypeX")
        Sequence = 0
        ' A missing or empty SequenceX leaves Sequence at 0. A non-numeric value makes CInt throw.
        If Request.QueryString("SequenceX") <> "" Then
            Sequence = CInt(Request.QueryString("SequenceX"))
        End If
        TypeName = String.Empty
        ' Files, or Files_Ext with sequence 0, both count as the main body text.
        If TypeX = "Files" Or (TypeX = "Files_Ext" And Sequence = 0) Then
            TypeName = "(文件正文)"
        ElseIf TypeX = "Files_Pic" Then
            TypeName = "(个人照片)"
            TypeX = "Files_Ext"
            Sequence = 1
        ElseIf TypeX = "Files_Ext" Then
            TypeName = "(文件附件, 顺序:" & Trim(Sequence) & ")"
        ElseIf TypeX = "Mail_Attach" Then
            TypeName = "(邮件附件, 顺序:" & Trim(Sequence) & ")"
        End If
        Me.Typetext.Text = TypeName

    End Sub


#End Region

#Region "上传操作"
    ''' <summary>
    ''' Stores the first posted file through rsToBin, using one connection that is closed in
    ''' Finally. It then writes script that flags and closes the calling window.
    ''' </summary>
    Public Sub updata()
        Randomize()
        Dim BackArgumentsString As String
        Dim rdomNum As Integer
        rdomNum = Int(9999 - 1000) * Rnd() + 1000
        Dim BatchNo As Integer
        BatchNo = 0

        ' BatchX falls back to 0 when absent, and it is passed as the mail batch below.
        If Request.QueryString("BatchX") <> "" Then
            BatchNo = CInt(Request.QueryString("BatchX"))
        End If

        '        文件格式
        Dim TypeX As String
        Dim Ojb As Object
        Dim ItemID As Int64
        Dim FileName As String
        Dim format As String
        Dim Data As Object
        TypeX = Request.QueryString("TypeX")
        ItemID = Convert.ToInt64(Request.QueryString("ItemID"))

        Dim Sequence As Integer
        Sequence = 0
        If Request.QueryString("SequenceX") <> "" Then
            Sequence = CInt(Request.QueryString("SequenceX"))
        End If

        Dim Cls_GetMail_Attach As New Cls_GetMail_Attach
        Dim DClient As New GARRAVEX_Public
        Dim SqlConn As SqlConnection = DClient.U_GetSqlDBconn
        Try

        '不一定是同一个FileKB上传：当Batch=0且UploadFile.aspx上传
        If BatchNo > 0 Then
            rdomNum = BatchNo
        End If


        '        调用上传函数
        '        文件模块使用的函数    格式对应扩展字段值
        If TypeX = "Mail_Attach" Then
            Cls_GetMail_Attach.CID = ItemID
            Cls_GetMail_Attach.Batch = CShort(BatchNo)
            Cls_GetMail_Attach.OperationUid = DClient.UserUID
            Cls_GetMail_Attach.Password = DClient.UserPsw
            Cls_GetMail_Attach.Sequence = 255
            Dim dt As DataTable
            dt = Cls_GetMail_Attach.GetMail_Attach(SqlConn)
            Dim row() As DataRow
            row = dt.Select("Sequence=" & Sequence)
            ItemID = row(0)("Id")
        End If
        Dim FileOldName As String


        Dim ExtFildKey As String
        ExtFildKey = String.Empty
        FileName = String.Empty
        Data = Request.Files.Item(0).InputStream
        If Request.Files.Item(0).FileName.LastIndexOf(".") >= 0 Then
            ' Keeps only the extension, dot included. For example, "a.v2.doc" gives ".doc", and a
            ' name without a dot leaves FileName empty.
            FileName = Request.Files.Item(0).FileName.Substring(Request.Files.Item(0).FileName.LastIndexOf("."))
        End If
        ' Maps TypeX to the storage key. For example, Files_Ext or Files_Pic with sequence 0 gives
        ' "Files", and with sequence 3 gives "Files_Ext". Any other TypeX leaves the key empty.
        Select Case TypeX
            Case "Files"
                ExtFildKey = "Files"
            Case "Files_Ext", "Files_Pic"
                If Sequence = 0 Then
                    ExtFildKey = "Files"
                Else
                    ExtFildKey = "Files_Ext"
                End If
            Case "Mail_Attach"
                ExtFildKey = "Mail_Attach"
        End Select
        ' The seventh optional argument is omitted. Sequence is narrowed to Short, so a value
        ' above 32767 throws an overflow.
        rsToBin(Data, ItemID, DClient.UserUID, FileName, ExtFildKey, SqlConn, , CShort(Sequence))
        Finally
            ' This runs even when the lookup or the store fails. The exception then propagates,
            ' and none of the closing script below is written.
            SqlConn.Close()
        End Try

        Dim fd_GARRAVEX_Pic As New UserFace
        ' Runs only for photo uploads, after the stored file is committed and the connection is
        ' closed. Both big and small face paths are requested for the current user.
        If TypeX = "Files_Pic" Then
            '        建立缩略个人照片
            fd_GARRAVEX_Pic.GetFacePath(DClient.UserUID, UserFace.FaceSize.Big)
            fd_GARRAVEX_Pic.GetFacePath(DClient.UserUID, UserFace.FaceSize.Small)
        End If
        ' The script tries three hosts in order: a modal dialog, which returns ItemID; a parent
        ' exposing GetRightWindow, which sets AddFlag and resubmits its form, falling back to the
        ' parent form; and otherwise the parent's returnValue. For mail attachments, ItemID is the
        ' resolved attachment Id.
        Response.Write("<script>if(window.dialogArguments){try{window.dialogArguments.parent.right.document.all('AddFlag').value=1;}catch(e){}")
        Response.Write("window.returnValue=" & ItemID & ";window.close()}")
        Response.Write("else if(parent.GetRightWindow){try{parent.GetRightWindow().document.all('AddFlag').value=1;" & ControlChars.Lf & ControlChars.Cr)
        Response.Write("parent.GetRightWindow().document.forms[0].submit();}catch(e){parent.document.forms[0].submit();}parent.closeWin()}")
        Response.Write("else{try{parent.GetdialogArguments();parent.right.document.all('AddFlag').value=1;}catch(e){}")
        Response.Write("parent.returnValue=" & ItemID & ";parent.closeWin()}")
        Response.Write("</script>")
        ' Ends the response so only the script reaches the client, not the page markup.
        Response.End()
    End Sub

#End Region
    '按照Size转化为带文字的String
    Public Function SizeToString(ByVal Size As Double) As String
        ' Examples: 500 gives "500 Byte", 1536 becomes 1.5 and gives "1.50 KB", and 3145728 gives
        ' "3.00 MB".
        If Size < 1024 Then
            Return Size.ToString & " Byte"
        ElseIf Size < 1024 ^ 2 Then
            Size /= 1024
            Return Size.ToString("0.00") & " KB"
        Else
            Size /= 1024 ^ 2
            Return Size.ToString("0.00") & " MB"
        End If
    End Function


    ''' <summary>
    ''' Exposed to client script through the Ajax library, with read/write session access.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function Getprogess(ByVal upid As String) As String()
        ' Progress is looked up in application state by the upload id, so any request can poll it.
        Dim up As Progress = HttpUploadModule.GetProgress(upid, HttpContext.Current.Application)


        If up Is Nothing = False Then

            If up.State = UploadState.ReceivingData Then

                '数据传输过程中     
                Dim FileSize As String = SizeToString(up.ContentLength)         '文件大小
                Dim Received As String = SizeToString(up.BytesRead)         '已接收的数据大小
                Dim UseTime As TimeSpan = (Now - up.Start)                  '用时 
                ' Average bytes per second since the start. For example, 2097152 bytes in 4 s is
                ' 524288 per second, shown as "512.00 KB/s".
                Dim Speed As String = SizeToString(up.BytesRead / UseTime.TotalSeconds) & "/s"
                ' The ratio is formatted as a percent, so 0.25 becomes "25%".
                Dim pre As String = (up.BytesRead / up.ContentLength).ToString("0%")    '百分比计算 

                ' Fields in order: state, total size, received, speed, elapsed seconds and
                ' percent. The other states return a single-element array, and an unknown id
                ' returns "Ready".
                Return New String() {"ReceivingData", FileSize, Received, Speed, UseTime.TotalSeconds.ToString("0.0") & "s", pre}

            ElseIf up.State = UploadState.Complete Then
                Return New String() {"completed"}
            Else
                Return New String() {"error"}
            End If
        End If
        Return New String() {"Ready"}
    End Function

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' Only the first file's name is checked. An empty name means nothing was chosen, so the
        ' user gets an alert instead of an upload.
        If Request.Files.Item(0).FileName <> "" Then
            updata()
        Else
            Response.Write("<script>alert('请选择本地一个文件');</script>")
        End If
    End Sub
End Class
