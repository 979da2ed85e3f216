Imports System.Data.SqlClient
Imports ZaltaTro.ClToMod
Imports ZaltaTro.SysFileTable.ClResFile
Imports GARRAVEXLibrary
Imports ZaltaTro.SysFileTable
Imports ZaltaTro.ClTo_G
Imports OpenPOP.POP3

''' <summary>
''' Code-behind for a web mailbox page that reads a POP3 account and can copy mail into the file
''' system. Each request gets a new page instance, so the POP client and fields below start empty
''' every time. The per-user settings live in MailXML/UserConfig.XML, and a per-address header cache
''' lives in MailXML/&lt;address&gt;.XML.
''' </summary>
Public Class ProcessMail_InterNetMailBox
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "
    Protected WithEvents Cat_Name As System.Web.UI.WebControls.Label
    Protected WithEvents MailBox As System.Web.UI.WebControls.Label
    Protected WithEvents Meg As System.Web.UI.WebControls.Label

    Protected WithEvents HyperLinkGoTo As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLinkReturn As System.Web.UI.WebControls.HyperLink
    Protected WithEvents LinkButtonCopy As System.Web.UI.WebControls.Button
    Protected WithEvents LinkButtonMove As System.Web.UI.WebControls.Button
    Protected WithEvents HyperLinkC As System.Web.UI.WebControls.Button
    Protected WithEvents Div_YOrN As System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents Div_W As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents POPSer As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents SMTPSer As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents MailAdd As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents MailUser As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents SelectM As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents CheckboxAuto As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents SetMail As System.Web.UI.WebControls.Button

    Protected WithEvents ButtonC As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Div_Set As System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents LabelSubject As System.Web.UI.WebControls.Label
    Protected WithEvents LabelForm As System.Web.UI.WebControls.Label
    Protected WithEvents LabelFormMail As System.Web.UI.WebControls.Label
    Protected WithEvents LabelDate As System.Web.UI.WebControls.Label
    Protected WithEvents LabelText As System.Web.UI.WebControls.Label
    Protected WithEvents ButtonMailre As System.Web.UI.WebControls.Button
    Protected WithEvents Div_MailText As System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents DataList1 As System.Web.UI.WebControls.DataList
    Protected WithEvents PageID As System.Web.UI.WebControls.Label
    Protected WithEvents LnkPrev As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LnkNext As System.Web.UI.WebControls.LinkButton

    Protected WithEvents HyperLinkNew As System.Web.UI.WebControls.HyperLink
    Protected WithEvents LinkButtonSet As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HyperLinkMoveOrCopy As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLinkDele As System.Web.UI.WebControls.HyperLink
    Protected WithEvents LinkButtonDele As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButtonSubtim As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButtonViewMail As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MailList As System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents JavaScript As System.Web.UI.WebControls.Label

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region
    ''' <summary>
    ''' Connected only between connect() and Disconnect(). Every handler that talks to the server
    ''' opens and closes it within the same request.
    ''' </summary>
    Private _popClient As POPClient = New POPClient()
    Private clpub As ClsPub = New ClsPub()
    ''' <summary>
    ''' Shared, so one lock object serves every request in the application. SetMail_Click holds it
    ''' while it reads, changes and rewrites the config file that all users share.
    ''' </summary>
    Friend Shared ReadOnly UserConfigLock As New Object()
    ''' <summary>
    ''' Set only by connect(). Handlers that don't connect first reload it from
    ''' Session("MailAddress") before they build the cache file path.
    ''' </summary>
    Dim MailAddress As String
    ''' <summary>
    ''' UID list read at connect. GetSID turns a UID into its message number through this list, so
    ''' it must be filled before GetSID or DLMail runs.
    ''' </summary>
    Dim MailUIDs As ArrayList
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' These client handlers hide the settings and list panels and show Div_W before the
        ' postback is sent. The server handler then decides which panel stays visible in the
        ' reply.
        LinkButtonSubtim.Attributes.Add("Onclick", "Div_Set.style.display='none';MailList.style.display='none';Div_W.style.display='';")
        LinkButtonCopy.Attributes.Add("Onclick", "Div_Set.style.display='none';MailList.style.display='none';Div_W.style.display='';Div_YOrN.style.display='none';")
        LinkButtonMove.Attributes.Add("Onclick", "Div_Set.style.display='none';MailList.style.display='none';Div_W.style.display='';Div_YOrN.style.display='none';")
        LinkButtonDele.Attributes.Add("Onclick", "Div_Set.style.display='none';MailList.style.display='none';Div_W.style.display='';")

        HyperLinkDele.Attributes.Add("Onclick", "Dele();")
        HyperLinkC.Attributes.Add("Onclick", "Div_YOrN.style.display='none';")
        HyperLinkMoveOrCopy.Attributes.Add("Onclick", "MoveOrCopy();")
        SetMail.Attributes.Add("Onclick", "Div_Set.style.display='none';Div_W.style.display='';MailList.style.display='none'")


        ' GetMailBoxId queries the database on every request, including postbacks. It returns 0
        ' when no parameter is stored.
        HyperLinkGoTo.NavigateUrl = "Filelist.aspx?CID=" & GetMailBoxId()
        ButtonMailre.Attributes.Add("Onclick", "Div_Set.style.display='none';MailList.style.display='';Div_W.style.display='';Div_MailText.style.display='none';")
        ' On first load the page does no mail work itself. It emits a script that calls one of the
        ' client functions ClickSet, ClickView or ClickSubtim, and that script posts back to the
        ' matching button handler.
        If Not Page.IsPostBack Then
            LnkPrev.Enabled = False
            LnkNext.Enabled = False
            ' connect() redirects here with Type=Set on any failure, so the user sees the alert
            ' and the settings panel instead of an error.
            If Request.QueryString("Type") = "Set" Then
                JavaScript.Text = "<script>alert('连接失败,请检查设置');var hand=setTimeout('ClickSet()',0);</script>"
            Else
                ' A MID in the query string comes from a subject link built by SubStr. The page
                ' then opens on the single-mail view, with the navigation links hidden.
                If Request.QueryString("MID") <> "" Then
                    HyperLinkGoTo.Visible = False
                    HyperLinkReturn.Visible = False
                    JavaScript.Text = "<Script>var hand=setTimeout('ClickView()',0);</Script>"
                Else
                    JavaScript.Text = "<Script>var hand=setTimeout('ClickSubtim()',0);</Script>"
                End If
            End If
        Else
            ' A Label keeps its Text in ViewState, so without this line the auto-click script from
            ' the first load would run again after every postback.
            JavaScript.Text = ""
        End If
        Dim clu As New GARRAVEX_UserConn()
        HyperLinkReturn.NavigateUrl = "mireMexMailBox.aspx?sv=" + clu.SerSVName + "&db=" + clu.SerDBName
    End Sub
    '查看单封邮件
    Public Sub OpenMail(ByVal ID As String)
        ' Fetches one whole message by UID and fills the detail labels. It opens and closes its
        ' own POP session.
        Dim myMessage As OpenPOP.MIMEParser.Message
        Dim SID As Integer
        connect()
        SID = GetSID(ID)
        ' GetSID looks the UID up in the list read by connect() just above, so the number matches
        ' this session's numbering.
        myMessage = _popClient.GetMessage(SID, False)
        LabelSubject.Text = Server.HtmlEncode(myMessage.Subject)
        LabelDate.Text = FormatDate(myMessage.Date)
        LabelForm.Text = Server.HtmlEncode(myMessage.From)
        LabelFormMail.Text = Server.HtmlEncode(myMessage.FromEmail)
        ' Only the last MessageBody entry is shown. Every field is HTML-encoded before it is
        ' placed in a label.
        LabelText.Text = Server.HtmlEncode(myMessage.MessageBody(myMessage.MessageBody.Count - 1))
        If UCase(Left(myMessage.ContentType, myMessage.ContentType.IndexOf("/"))) = "TEXT" Then
            LabelText.Text = LabelText.Text.Replace(vbCr, "<br>")
        Else
            LabelText.Text = LabelText.Text
        End If
        _popClient.Disconnect()
    End Sub
    '收件箱
    Private Sub LinkButtonSubtim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButtonSubtim.Click
        ' The list is built only when the config file exists and holds a row for the current user.
        ' Otherwise the settings panel is shown so an account can be entered.
        If IO.File.Exists(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML") = True Then
            Dim ds As New DataSet
            ds.ReadXml(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML")
            Dim dr As DataRow()
            dr = ds.Tables(0).Select("UID='" & clpub.Gca.OperationUid & "'")
            If dr.Length > 0 Then
                MailBox.Text = "(" & dr(0)("Address") & "的收件箱)"
                Dim MyDs As New DataSet
                connect()
                Try
                    ' GetMailList needs the open session and the MailAddress that connect() sets.
                    ' The Finally ends the POP session even if listing or binding fails.
                    MyDs = GetMailList()
                    Bind_MailList(MyDs, 1)
                Finally
                    _popClient.Disconnect()
                End Try
            Else '没有设置账号
                Div_W.Attributes.Add("style", "display:none ")
                MailList.Attributes.Add("style", "display:none")
                Div_Set.Attributes.Add("style", "")
            End If
        Else '没有设置账号
            Div_W.Attributes.Add("style", "display:none ")
            MailList.Attributes.Add("style", "display:none")
            Div_Set.Attributes.Add("style", "")
        End If
    End Sub
    '邮箱列表
    Private Sub Bind_MailList(ByVal MyDs As DataSet, ByVal PageNO As Integer)
        ' Renders one page of the list from a dataset shaped like BindDs, whether it came fresh
        ' from the server or from the cache file. Page numbers start at 1.
        Dim tempds As New DataSet
        Dim Mc As Integer
        ' The page size MC comes from the user's row, or from the first row when the user has
        ' none. If the config file is missing, Mc stays 0.
        If IO.File.Exists(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML") Then
            tempds.ReadXml(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML")
            Dim udr As DataRow() = tempds.Tables(0).Select("UID='" & clpub.Gca.OperationUid & "'")
            If udr.Length > 0 Then
                Mc = udr(0)("MC")
            Else
                Mc = tempds.Tables(0).Rows(0)("MC")
            End If
        End If
        Dim ds As New System.Web.UI.WebControls.PagedDataSource
        Dim dv As DataView = MyDs.Tables(0).DefaultView
        ' Newest first. Paging is applied after the sort, so page 1 always holds the latest mails.
        dv.Sort = "Date DESC" '指定排序主字段
        ds.DataSource = dv
        ds.AllowPaging = True
        ds.PageSize = Mc
        ' For example, with 23 mails, MC 10 and page 3, the index is 2 and rows 21–23 are shown.
        ' IsLastPage is then true, so Next is disabled.
        ds.CurrentPageIndex = PageNO - 1
        ' PageID is the only record of the current page. The paging, copy, delete and move
        ' handlers read it back on the next postback.
        PageID.Text = PageNO
        If ds.IsFirstPage Then
            LnkPrev.Enabled = False
        Else
            LnkPrev.Enabled = True
        End If
        If ds.IsLastPage Then
            LnkNext.Enabled = False
        Else
            LnkNext.Enabled = True
        End If
        DataList1.DataSource = ds
        DataList1.DataBind()
        Dim dr As DataRow()
        ' Counts all rows and the rows still marked new. GetMailList marks a mail new only on the
        ' first listing that sees its UID.
        dr = MyDs.Tables(0).Select("IsNew=true")
        Meg.Text = "共有邮件<font color='#990000'>" & MyDs.Tables(0).Rows.Count & "</font>封/<font color='#990000'>" & dr.Length & "</font>封新邮件"
        Div_W.Attributes.Add("style", "display:none")
        Div_Set.Attributes.Add("style", "display:none")
        MailList.Attributes.Add("style", "")
    End Sub
    '获取邮箱连接
    Private Sub connect()
        ' Opens the POP session for the current user's config row. Any exception goes to the Catch
        ' below, including a missing file or a missing row (dr(0) throws).
        Try
            Dim ds As New DataSet
            ds.ReadXml(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML")
            Dim dr As DataRow()
            dr = ds.Tables(0).Select("UID='" & clpub.Gca.OperationUid & "'")

            _popClient.ReceiveContentSleepInterval = 1
            _popClient.WaitForResponseInterval = 10
            _popClient.SendTimeOut = 900000
            _popClient.ReceiveTimeOut = 900000
            ' Port 110 is the standard plain POP3 port. The server name comes from the stored
            ' settings.
            _popClient.Connect(dr(0)("POPSer"), 110)
            _popClient.Authenticate(dr(0)("UserName"), dr(0)("UserPsw"))
            ' This UID list fixes the message numbering that GetSID uses for the rest of this
            ' session.
            MailUIDs = _popClient.GetMessageUIDs
            MailAddress = dr(0)("Address").ToString.Replace(".", "_")
            Session("MailAddress") = MailAddress
        Catch ex As Exception
            ' The disconnect may itself fail after a half-open connect, so its error is ignored.
            Try
                _popClient.Disconnect()
            Catch
            End Try
            ' Redirect ends the current request, so the caller's code after connect() does not run
            ' when the connection fails.
            Response.Redirect("internetmailbox.aspx?Type=Set")
        End Try
    End Sub

    ''' <summary>
    ''' Defines the list table. ID is the message number in the current session, MID is the server
    ''' UID, and the other columns hold the header fields plus the IsNew flag.
    ''' </summary>
    Public Function BindDs() As DataSet
        '定义数据集为MyDate,表为MytTable
        Dim MyDs As New DataSet("MyDataSet")
        Dim MyTable As New DataTable("MyDataTable")
        MyDs.Tables.Add(MyTable)
        Dim ID As New DataColumn("ID", Type.GetType("System.String"), "", MappingType.Element)
        Dim MID As New DataColumn("MID", Type.GetType("System.String"), "", MappingType.Element)
        Dim subject As New DataColumn("Subject", Type.GetType("System.String"), "", MappingType.Element)
        Dim from As New DataColumn("From", Type.GetType("System.String"), "", MappingType.Element)
        Dim FromMailColumn As New DataColumn("FromMail", Type.GetType("System.String"), "", MappingType.Element)
        Dim Dates As New DataColumn("Date", Type.GetType("System.DateTime"), "", MappingType.Element)
        Dim AttCount As New DataColumn("AttCount", Type.GetType("System.Int32"), "", MappingType.Element)
        Dim IsNew As New DataColumn("IsNew", Type.GetType("System.Boolean"), "", MappingType.Element)
        '将数据列加入到表中
        MyTable.Columns.Add(ID)
        MyTable.Columns.Add(MID)
        MyTable.Columns.Add(subject)
        MyTable.Columns.Add(from)
        MyTable.Columns.Add(FromMailColumn)
        MyTable.Columns.Add(Dates)
        MyTable.Columns.Add(AttCount)
        MyTable.Columns.Add(IsNew)

        BindDs = MyDs
    End Function
    '邮箱列表
    Private Function GetMailList() As DataSet
        ' Builds the full list for the connected session, reusing cached headers by UID. Only
        ' mails whose UID is not in the cache are fetched from the server. It then overwrites the
        ' cache file.
        Dim MyDs, OldDs As DataSet
        MyDs = BindDs()
        OldDs = New DataSet()
        Dim UIDs As ArrayList = _popClient.GetMessageUIDs
        If IO.File.Exists(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML") Then
            OldDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
        End If
        ' Message numbers in a POP session start at 1, so position i maps to number i + 1.
        For i As Int16 = 0 To UIDs.Count - 1
            ' With no cache file, or a cache that yields no table, every header is fetched and
            ' every mail is marked new.
            If OldDs.Tables.Count > 0 Then
                Dim dr As DataRow()
                dr = OldDs.Tables(0).Select("MID='" & UIDs(i) & "'")

                ' A cache hit copies the stored header and clears IsNew. For example, if the cache
                ' holds X,Y and the server now has X,Z, then X is copied and not new, and Z is
                ' fetched and marked new.
                If dr.Length > 0 Then
                    Dim tmp As DataRow
                    tmp = MyDs.Tables(0).NewRow()
                    tmp("ID") = i + 1
                    tmp("MID") = UIDs(i)
                    tmp("Subject") = dr(0)("Subject")
                    tmp("From") = dr(0)("From")
                    tmp("FromMail") = dr(0)("FromMail")
                    tmp("Date") = dr(0)("Date")
                    tmp("AttCount") = dr(0)("AttCount")
                    tmp("IsNew") = False
                    MyDs.Tables(0).Rows.Add(tmp)
                Else
                    Dim myMessage As OpenPOP.MIMEParser.Message
                    myMessage = _popClient.GetMessageHeader(i + 1)
                    Dim dt As DateTime
                    Try
                        ' A Date that can't be read falls back to the current time, so sorting by
                        ' Date still works.
                        dt = myMessage.Date
                    Catch ex As Exception
                        dt = Now()
                    End Try
                    Dim tmp As DataRow
                    tmp = MyDs.Tables(0).NewRow()
                    tmp("ID") = i + 1
                    tmp("MID") = UIDs(i)
                    tmp("Subject") = myMessage.Subject
                    tmp("From") = myMessage.From
                    tmp("FromMail") = myMessage.FromEmail
                    tmp("Date") = dt
                    tmp("AttCount") = myMessage.AttachmentCount
                    tmp("IsNew") = True
                    MyDs.Tables(0).Rows.Add(tmp)
                End If
            Else
                Dim myMessage As OpenPOP.MIMEParser.Message
                myMessage = _popClient.GetMessageHeader(i + 1)
                Dim dt As DateTime
                Try
                    dt = myMessage.Date
                Catch ex As Exception
                    dt = Now()
                End Try
                Dim tmp As DataRow
                tmp = MyDs.Tables(0).NewRow()
                tmp("ID") = i + 1
                tmp("MID") = UIDs(i)
                tmp("Subject") = myMessage.Subject
                tmp("From") = myMessage.From
                tmp("FromMail") = myMessage.FromEmail
                tmp("Date") = dt
                tmp("AttCount") = myMessage.AttachmentCount
                tmp("IsNew") = True
                MyDs.Tables(0).Rows.Add(tmp)
            End If
        Next
        ' The file is rewritten with only the UIDs now on the server. This drops deleted mails
        ' from the cache, and mails shown as new now will be not new on the next listing.
        MyDs.WriteXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
        GetMailList = MyDs
    End Function
    '下一页
    Private Sub LnkNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkNext.Click
        ' Paging reads only the cache file and never connects. PageID holds the page shown before
        ' this postback.
        Dim UserDs As New DataSet()
        MailAddress = Session("MailAddress")
        UserDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
        Bind_MailList(UserDs, CInt(PageID.Text) + 1)
    End Sub
    '上一页
    Private Sub LnkPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkPrev.Click
        Dim UserDs As New DataSet()
        MailAddress = Session("MailAddress")
        UserDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
        Bind_MailList(UserDs, CInt(PageID.Text) - 1)
    End Sub
    '复选框
    Public Function ChickBox(ByVal id As String) As String
        ' Every row's checkbox shares the name "checkbox". The browser posts all checked UIDs as
        ' one comma-joined value, which the copy, delete and move handlers split.
        ChickBox = " <input type='checkbox' name='checkbox' value='" & Server.HtmlEncode(id) & "'>"
    End Function
    '截取邮件主题
    Public Function SubStr(ByVal str As String, ByVal MID As String) As String
        ' The MID is URL-encoded for the query string and then HTML-encoded for the attribute. The
        ' link opens the page in a new window, where Page_Load starts the single-mail view.
        str = "<font color='#716844'><a href='InterNetMailBox.aspx?MID=" & Server.HtmlEncode(Server.UrlEncode(MID)) & "' target='_blank'>" & Server.HtmlEncode(str) & "</a></font>"
        SubStr = str
    End Function
    '将时间格式转化为2007年1月1日上午00:00
    Public Function FormatDate(ByVal YDate As Date) As String
        ' Joins the long date and the short time with no separator between them. Both parts follow
        ' the server's current culture.
        FormatDate = YDate.ToLongDateString & YDate.ToShortTimeString
    End Function
    '是否是未读邮件，是返回一个NEW图片，否则返回空
    Public Function NewIcon(ByVal isnew As Boolean) As String
        Dim str As String
        If isnew = True Then
            str = "<img src='images/new.gif' width='28' height='11'>"
        Else
            str = ""
        End If
        NewIcon = str
    End Function
    Public Function re(ByVal address As String) As String
        ' Builds a mailto reply link from the sender address, HTML-encoded.
        re = "<a href='mailto:" & Server.HtmlEncode(address) & "' target='_blank'>回复</a>"
    End Function
    Public Function FromMail(ByVal address As String) As String
        FromMail = "<a href='mailto:" & Server.HtmlEncode(address) & "' target='_blank'><font color='#716844'>" & Server.HtmlEncode(address) & "</font></a>"
    End Function
    '复制单封邮件到文件系统
    Private Sub LinkButtonCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButtonCopy.Click
        ' Each checked UID is downloaded through DLMail within a single POP session. The mails
        ' stay on the server.
        Dim ck As String = Request.Form("checkbox")
        If ck <> "" Then
            connect()
            For i As Integer = 0 To ck.Split(",").Length - 1
                If ck.Split(",")(i) <> "" Then
                    DLMail(ck.Split(",")(i))
                End If
            Next
            _popClient.Disconnect()
            Dim NewDs As New DataSet
            ' MailAddress was set by connect() above, so the cache file read here is the one that
            ' matches this account.
            NewDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
            Bind_MailList(NewDs, PageID.Text)
            JavaScript.Text = "<script>alert('" & ck.Split(",").Length & "个文件成功复制!');</script>"
        Else
            Dim NewDs As New DataSet
            MailAddress = Session("MailAddress")
            NewDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
            Bind_MailList(NewDs, PageID.Text)
            ' With nothing checked, no connection is made. The list is redrawn from the cache at
            ' the current page.
            JavaScript.Text = "<script>alert('你没有选中文件!');</script>"
        End If
    End Sub
    '根据MD5获取邮件的ID
    ' The number is the mail's place in this session's UIDL list (read at connect, before any deletion), not the
    ' one cached with the list: the mailbox may have changed since.
    Public Function GetSID(ByVal MID As String) As Integer
        ' IndexOf gives -1 for an unknown UID, so the result is 0. For a known UID the result is
        ' its position plus 1; for example, with ["a","b","c"], "b" gives 2.
        GetSID = MailUIDs.IndexOf(MID) + 1
    End Function
    ''' <summary>
    ''' Copies one message into the file store given by GetMailBoxId. It needs an open session and
    ''' the MailUIDs filled by connect().
    ''' </summary>
    Public Sub DLMail(ByVal ID As String)
        Dim myMessage As OpenPOP.MIMEParser.Message
        Dim SID As Integer
        SID = GetSID(ID)
        myMessage = _popClient.GetMessage(SID, False)
        Dim cl As AddFile = New AddFile(GetMailBoxId())
        cl.Subject = myMessage.Subject
        cl.FileDate = myMessage.Date
        cl.Author = myMessage.From
        cl.Description = Now.ToLongDateString & "转入"
        ' The last body part is saved as an .htm file. The name this returns links each attachment
        ' below to that main file.
        Dim MainName As String = cl.WriteFile(myMessage.MessageBody(myMessage.MessageBody.Count - 1), ".htm")
        Dim Att As OpenPOP.MIMEParser.Attachment
        Dim i As Integer
        For i = 0 To myMessage.AttachmentCount - 1
            Att = myMessage.Attachments(i)
            ' Parts flagged NotAttachment are skipped.
            If Att.NotAttachment = False Then
                Dim fd As New AddFile
                Dim ret() As Byte
                Try
                    ' The byte source is chosen in order: raw bytes when the part is held as
                    ' bytes, then non-empty decoded content. Otherwise, or when any of these
                    ' throws, the raw text is converted with the system default encoding.
                    If (Att.InBytes) Then
                        ret = Att.RawBytes
                    ElseIf (Att.DecodedAttachment.Length > 0) Then
                        ret = Att.DecodedAttachment
                    ElseIf (Att.ContentType.ToLower() = "message/rfc822".ToLower()) Then
                        ret = System.Text.Encoding.Default.GetBytes(Att.RawAttachment)
                    Else
                        ret = System.Text.Encoding.Default.GetBytes(Att.RawAttachment)
                    End If
                Catch ex As Exception
                    ret = System.Text.Encoding.Default.GetBytes(Att.RawAttachment)
                End Try
                ' The stored name falls back to the part's description when it has no file name.
                ' The index i is passed along with it.
                If Att.ContentFileName <> "" Then
                    fd.WriteFile_Ext(MainName, Att.ContentFileName, ret, i)
                Else
                    fd.WriteFile_Ext(MainName, Att.ContentDescription, ret, i)
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Reads the system parameter "g" + the user's UID. A missing or empty value gives 0; any other
    ''' value goes through CLng.
    ''' </summary>
    Private Function GetMailBoxId() As Long
        Dim clpub As New ClsPub()
        Dim tmpcnQuatatix As SqlConnection = clpub.cnQuatatix
        Dim cls As New Cls_GetSysPara
        cls.SysPara = "g" & clpub.Gca.OperationUid
        Dim r As String = cls.GetSysPara(tmpcnQuatatix)
        tmpcnQuatatix.Close()
        If r Is Nothing Then
            Return 0
        ElseIf IsDBNull(r) Then
            Return 0
        ElseIf r = "" Then
            Return 0
        Else
            Return CLng(r)
        End If
    End Function
    '批量删除 
    Private Sub LinkButtonDele_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButtonDele.Click
        Dim ck As String = Request.Form("checkbox")
        If ck <> "" Then
            connect()
            ' DELE only marks a message, and numbers stay fixed until QUIT. So every UID here maps
            ' to its original number, even after earlier deletions in this same loop.
            For i As Integer = 0 To ck.Split(",").Length - 1
                If ck.Split(",")(i) <> "" Then
                    _popClient.DeleteMessage(GetSID(ck.Split(",")(i)))
                End If
            Next
            ' The deletions take effect at QUIT: the list is read in a new session, numbered afresh.
            _popClient.Disconnect()
            connect()
            Dim NewDs As New DataSet
            NewDs = GetMailList()
            ' The current page is kept even though the list has shrunk.
            Bind_MailList(NewDs, PageID.Text)
            _popClient.Disconnect()
            JavaScript.Text = "<script>alert('" & ck.Split(",").Length & "个文件删除成功!');</script>"
        Else
            Dim NewDs As New DataSet
            MailAddress = Session("MailAddress")
            NewDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
            Bind_MailList(NewDs, PageID.Text)
            JavaScript.Text = "<script>alert('你没有选中文件!');</script>"
        End If
    End Sub
    ''' <summary>
    ''' Defines the per-user config table. MC is stored as a string and converted to an integer
    ''' where it is read.
    ''' </summary>
    Public Function BindUserDs() As DataSet
        '定义数据集为MyDate,表为MytTable
        Dim MyDs As New DataSet("MyDataSet")
        Dim MyTable As New DataTable("MyDataTable")
        MyDs.Tables.Add(MyTable)
        Dim UID As New DataColumn("UID", Type.GetType("System.String"), "", MappingType.Element)
        Dim POPSer As New DataColumn("POPSer", Type.GetType("System.String"), "", MappingType.Element)
        Dim SMTPSer As New DataColumn("SMTPSer", Type.GetType("System.String"), "", MappingType.Element)
        Dim Address As New DataColumn("Address", Type.GetType("System.String"), "", MappingType.Element)
        Dim UserName As New DataColumn("UserName", Type.GetType("System.String"), "", MappingType.Element)
        Dim UserPsw As New DataColumn("UserPsw", Type.GetType("System.String"), "", MappingType.Element)
        Dim MC As New DataColumn("MC", Type.GetType("System.String"), "", MappingType.Element)
        '将数据列加入到表中
        MyTable.Columns.Add(UID)
        MyTable.Columns.Add(POPSer)
        MyTable.Columns.Add(SMTPSer)
        MyTable.Columns.Add(Address)
        MyTable.Columns.Add(UserName)
        MyTable.Columns.Add(UserPsw)
        MyTable.Columns.Add(MC)
        BindUserDs = MyDs
    End Function
    '保存设置
    Private Sub SetMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetMail.Click
        ' Reading, changing and writing the shared file all happen under the lock. Two saves at
        ' once in this application would otherwise each write back a copy missing the other's
        ' change.
        SyncLock UserConfigLock
        Dim UserDs As New DataSet
        If IO.File.Exists(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML") Then
            UserDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML")
        Else
            UserDs = BindUserDs()
        End If
        Dim dr As DataRow()
        dr = UserDs.Tables(0).Select("UID='" & clpub.Gca.OperationUid & "'")
        ' The page size comes from the drop-down, unless the auto box is checked, in which case it
        ' is derived from the screen height.
        Dim Mc As Integer = SelectM.Value
        If CheckboxAuto.Checked = True Then
            Mc = AutoMc()
        End If
        Dim tmp As DataRow
        ' An existing row for this UID is edited in place. Otherwise a new row is added. Either
        ' way each user keeps a single row.
        If dr.Length > 0 Then
            tmp = UserDs.Tables(0).Select("UID='" & clpub.Gca.OperationUid & "'")(0)
            tmp("UID") = clpub.Gca.OperationUid
            tmp("POPSer") = POPSer.Value
            tmp("SMTPSer") = SMTPSer.Value
            tmp("Address") = MailAdd.Value
            tmp("UserName") = MailUser.Value
            ' The password is read from the raw form field MailPsw, not from a server control.
            tmp("UserPsw") = Request.Form("MailPsw")
            tmp("MC") = Mc

            UserDs.Tables(0).Select("UID='" & clpub.Gca.OperationUid & "'")(0) = tmp
        Else
            tmp = UserDs.Tables(0).NewRow()
            tmp("UID") = clpub.Gca.OperationUid
            tmp("POPSer") = POPSer.Value
            tmp("SMTPSer") = SMTPSer.Value
            tmp("Address") = MailAdd.Value
            tmp("UserName") = MailUser.Value
            tmp("UserPsw") = Request.Form("MailPsw")
            tmp("MC") = Mc
            UserDs.Tables(0).Rows.Add(tmp)
        End If
        UserDs.WriteXml(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML")
        End SyncLock
        ' ClickSubtim posts back to LinkButtonSubtim_Click, which lists the mailbox with the new
        ' settings.
        JavaScript.Text = "<Script>var hand=setTimeout('ClickSubtim()',0);</Script>"
    End Sub
    '计算分页
    Public Function AutoMc() As Integer
        Dim Heigth As Integer
        ' HeightPixel is read from Session. Without it, 345 is used.
        If Session("HeightPixel") <> Nothing Then
            Heigth = Session("HeightPixel")
        Else
            Heigth = 345
            '保存默认分辨率为800*600
        End If
        ' Math.Round rounds halves to even. For example, 345/40 = 8.625 gives 9, 700/40 = 17.5
        ' gives 18 and 660/40 = 16.5 gives 16.
        AutoMc = Math.Round(Heigth / 40)
    End Function
    Private Sub LinkButtonSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButtonSet.Click
        Dim ds As New DataSet
        ' Expects the file and the user's row to exist: with either one missing, the read or dr(0)
        ' throws.
        ds.ReadXml(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML")
        Dim dr As DataRow()
        dr = ds.Tables(0).Select("UID='" & clpub.Gca.OperationUid & "'")
        POPSer.Value = dr(0)("POPSer")
        SMTPSer.Value = dr(0)("SMTPSer")
        MailAdd.Value = dr(0)("Address")
        MailUser.Value = dr(0)("UserName")
        SelectM.Value = dr(0)("MC")
        ' The auto box is cleared, so saving without rechecking it keeps the MC chosen in the
        ' drop-down.
        CheckboxAuto.Checked = False
        ' The password is not held in a server control. It is written into the MailPsw input by
        ' this script.
        JavaScript.Text = "<script>Div_Set.style.display='';Div_W.style.display='none';MailList.style.display='none';document.getElementById('MailPsw').value='" & dr(0)("UserPsw") & "';</script>"
    End Sub
    '批量移动 
    Private Sub LinkButtonMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButtonMove.Click
        Dim ck As String = Request.Form("checkbox")
        ' Connects before checking the selection, so the empty case below also has to disconnect.
        connect()
        If ck <> "" Then
            For i As Integer = 0 To ck.Split(",").Length - 1
                If ck.Split(",")(i) <> "" Then
                    ' Each mail is downloaded before its DELE within the same session. The delete
                    ' only takes effect at QUIT, after every copy has finished.
                    DLMail(ck.Split(",")(i))
                    _popClient.DeleteMessage(GetSID(ck.Split(",")(i)))
                End If
            Next
            ' The deletions take effect at QUIT: the list is read in a new session, numbered afresh.
            _popClient.Disconnect()
            connect()
            Dim NewDs As New DataSet
            NewDs = GetMailList()
            Bind_MailList(NewDs, PageID.Text)
            _popClient.Disconnect()
            JavaScript.Text = "<script>alert('" & ck.Split(",").Length & "个文件移动成功!');</script>"
        Else
            _popClient.Disconnect()
            Dim NewDs As New DataSet
            MailAddress = Session("MailAddress")
            NewDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
            Bind_MailList(NewDs, PageID.Text)
            JavaScript.Text = "<script>alert('你没有选中文件!');</script>"
        End If
    End Sub

    ''' <summary>
    ''' Returns from the settings panel to the list drawn from the cache. Nothing changes when there
    ''' is no cache file yet.
    ''' </summary>
    Private Sub ButtonC_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonC.ServerClick
        Dim NewDs As New DataSet
        MailAddress = Session("MailAddress")
        If IO.File.Exists(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML") Then
            NewDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
            Bind_MailList(NewDs, PageID.Text)
            JavaScript.Text = "<script>Div_Set.style.display='none';Div_W.style.display='none';MailList.style.display='';</script>"
        End If
    End Sub
    ''' <summary>
    ''' Cancelling the confirm panel redraws the current page from the cache.
    ''' </summary>
    Private Sub HyperLinkC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HyperLinkC.Click
        Dim NewDs As New DataSet
        MailAddress = Session("MailAddress")
        NewDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
        Bind_MailList(NewDs, PageID.Text)
    End Sub

    ''' <summary>
    ''' Returns from the single-mail view to the list. PageID is empty when the page was opened from
    ''' a subject link, since no list was bound there, so page 1 is used.
    ''' </summary>
    Private Sub ButtonMailre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMailre.Click
        Dim NewDs As New DataSet
        MailAddress = Session("MailAddress")
        NewDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
        If PageID.Text <> "" Then
            Bind_MailList(NewDs, PageID.Text)
        Else
            Bind_MailList(NewDs, 1)
        End If
    End Sub


    ''' <summary>
    ''' Reached through ClickView, which Page_Load schedules when MID is present. The posted form
    ''' keeps the page's query string, so MID is still available here.
    ''' </summary>
    Private Sub LinkButtonViewMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButtonViewMail.Click
        If Request.QueryString("MID") <> "" Then
            OpenMail(Request.QueryString("MID"))
            HyperLinkGoTo.Visible = False
            HyperLinkReturn.Visible = False
            JavaScript.Text = "<script>Div_W.style.display='none';Div_MailText.style.display='';</script>"
        Else
            JavaScript.Text = "<Script>var hand=setTimeout('ClickSubtim()',0);</Script>"
        End If
    End Sub

End Class
