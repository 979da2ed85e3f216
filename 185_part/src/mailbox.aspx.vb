Imports System.Data
Imports System.IO
Imports ZaltaTro.ClFun_Pub
Imports OpenPOP.POP3
Imports System.Net.Mail

Partial Class ProcessMail_InterNetMail_MailBox
    Inherits System.Web.UI.Page
    Public Uid As Integer = 0
    ''' <summary>
    ''' These connection and account settings are filled by SetpubValue from the user's row in
    ''' UserConfig.XML on every request, postbacks included, before any click handler runs.
    ''' GetConnect, GetMailList and the cache file path all read them from here.
    ''' </summary>
    Public PopServer As String = String.Empty
    Public SmtpServer As String = String.Empty
    Public MailAddress As String = String.Empty
    Public UserName As String = String.Empty
    Public UserPsw As String = String.Empty
    ''' <summary>
    ''' Page size of the message list. It is 10 unless the "MC" column of the config row overrides
    ''' it, and Bind_MailList hands it to PagedDataSource.PageSize.
    ''' </summary>
    Public Mc As Integer = 10
    Public ssl As Boolean = False
    ''' <summary>
    ''' Only DLMail's catch block sets this. The move handler resets it before each DLMail call and
    ''' deletes the server copy only while it is still False, so a message leaves the server only
    ''' after its copy was written.
    ''' </summary>
    Private dlFailed As Boolean = False

    ''' <summary>
    ''' Loads the row whose UID column matches the current user. If the config file or the row is
    ''' missing, it redirects to the settings page, and Response.Redirect(url) ends the response, so
    ''' nothing after the redirect runs.
    ''' </summary>
    Public Sub SetpubValue(ByVal Uid As Integer)
        If Not System.IO.File.Exists(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML") Then
            ToSetUserConfig()
        End If
        Dim rw As DataRow()
        Dim myds As New DataSet
        myds.ReadXml(Request.PhysicalApplicationPath & "MailXML/UserConfig.XML")
        rw = myds.Tables(0).Select("UID='" & Uid.ToString & "'")
        If rw.Length > 0 Then
            Uid = CInt(rw(0).Item("UID"))
            PopServer = CStr(rw(0).Item("POPSer"))
            SmtpServer = CStr(rw(0).Item("SMTPSer"))
            MailAddress = CStr(rw(0).Item("Address"))
            ' The address is also kept in Session so Copy_Click's empty-selection branch can read
            ' it back.
            Session("MailAddress") = MailAddress
            UserName = CStr(rw(0).Item("UserName"))
            UserPsw = CStr(rw(0).Item("UserPsw"))
            Mc = CInt(rw(0).Item("MC"))
            MailBox.Text = "(" & MailAddress & "的收件箱)"
        Else
            ToSetUserConfig()
        End If

    End Sub

    ''' <summary>
    ''' Page_Load runs on every request, so account settings are always loaded before a click
    ''' handler uses them. Only the first visit fetches the list from the POP3 server. Postbacks
    ''' rebuild it in their handlers, either from the XML cache or from the server.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim MyConn As New GARRAVEX.UserConn.UserConn
        SetpubValue(MyConn.UserUID)
        ' The client-side confirm returns false when the user cancels, which stops the postback,
        ' so LinkButtonDele_Click never runs.
        LinkButtonDele.Attributes.Add("Onclick", "return confirm('你真的要删除吗?');")
        HyperLinkMoveOrCopy.Attributes.Add("Onclick", "copy();")
        If Not Page.IsPostBack Then
            Dim ds As New DataSet
            ds = GetMailList()
            Bind_MailList(ds, 1)
        End If
    End Sub

    Public Sub ToSetUserConfig()
        Response.Redirect("MailSetUser.aspx")
    End Sub

    ''' <summary>
    ''' Opens a POP3 session on port 110 and logs in. On any failure it writes an alert script into
    ''' the response and returns Nothing, so every caller has to handle a Nothing result.
    ''' </summary>
    Private Function GetConnect(ByVal PopSer As String, ByVal UserName As String, ByVal uPsw As String) As POPClient
        Dim ConnPop As New POPClient
        Try

            Dim MailCountDs As New DataSet

            ' Short polling intervals and very long send/receive timeouts keep slow header and
            ' body downloads from aborting midway.
            ConnPop.ReceiveContentSleepInterval = 1
            ConnPop.WaitForResponseInterval = 10
            ConnPop.SendTimeOut = 900000
            ConnPop.ReceiveTimeOut = 900000
            ConnPop.Connect(PopSer, 110)
            ConnPop.Authenticate(UserName, uPsw)
            Return ConnPop
        Catch ex As Exception
            Try
                ' Disconnect is wrapped in its own empty Try so that a failure while closing
                ' cannot hide the original error reported below.
                ConnPop.Disconnect()
            Catch
            End Try
            ' Backslashes are escaped first so the later \' and \x3c escapes are not doubled.
            ' Quotes, line breaks and "<" are neutralised so the message stays inside a
            ' single-quoted JavaScript string and cannot close the script tag.
            Response.Write("<script>alert('" & ex.Message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, " ").Replace(vbLf, " ").Replace("<", "\x3c") & "');</script>")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds an empty one-table schema for the message list. Bind_MailList sorts on "Date" and
    ''' filters on "IsNew", and the cache file written from this table is read back by name, so
    ''' these column names and types must stay in step.
    ''' </summary>
    Public Function BindDs() As DataSet
        Dim ds As New DataSet("MyDataSet")
        Dim dt As New DataTable("MyDataTable")
        ds.Tables.Add(dt)
        Dim ID As New DataColumn("ID", Type.GetType("System.String"), "", MappingType.Element)
        Dim MID As New DataColumn("MID", Type.GetType("System.String"), "", MappingType.Element)
        Dim subject As New DataColumn("Subject", Type.GetType("System.String"), "", MappingType.Element)
        Dim from As New DataColumn("From", Type.GetType("System.String"), "", MappingType.Element)
        Dim fromMail As New DataColumn("FromMail", Type.GetType("System.String"), "", MappingType.Element)
        Dim dat As New DataColumn("Date", Type.GetType("System.DateTime"), "", MappingType.Element)
        Dim AttCount As New DataColumn("AttCount", Type.GetType("System.Int32"), "", MappingType.Element)
        Dim IsNew As New DataColumn("IsNew", Type.GetType("System.Boolean"), "", MappingType.Element)
        dt.Columns.Add(ID)
        dt.Columns.Add(MID)
        dt.Columns.Add(subject)
        dt.Columns.Add(from)
        dt.Columns.Add(fromMail)
        dt.Columns.Add(dat)
        dt.Columns.Add(AttCount)
        dt.Columns.Add(IsNew)
        Return ds
    End Function

    Public Function GetOldDs(ByVal MailAddress As String) As DataSet
        Dim myDs As New DataSet

        If File.Exists(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML") Then
            myDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & MailAddress & ".XML")
        End If
        Return myDs
    End Function

    ''' <summary>
    ''' Rebuilds the list from the server's current UID list. A UID already in the cache reuses its
    ''' cached row and is marked not new. An unknown UID costs one header download and is marked
    ''' new. The result overwrites the cache, so messages gone from the server also drop out of the
    ''' cache.
    ''' </summary>
    Private Function GetMailList() As DataSet
        Dim ds As DataSet = BindDs()
        Dim MailListDs As DataSet
        MailListDs = GetOldDs(Me.MailAddress.Replace(".", "_"))

        Dim ClientPop As POPClient = GetConnect(Me.PopServer, Me.UserName, Me.UserPsw)
        Dim uids As System.Collections.ArrayList = Nothing
        Try
            ' If the UID listing fails, for example because GetConnect returned Nothing, the user
            ' is sent to the settings page.
            uids = ClientPop.GetMessageUIDs
        Catch ex As Exception
            ToSetUserConfig()
        End Try

        Dim mid As Short
        Try
        For mid = 0 To uids.Count - 1
            If MailListDs.Tables.Count > 0 Then
                Dim rw As DataRow()
                rw = MailListDs.Tables(0).Select("MID='" & uids.Item(mid) & "'")
                If rw.Length > 0 Then
                    Dim myrw As DataRow
                    myrw = ds.Tables(0).NewRow()
                    ' ID is the 1-based POP3 message number for this session (loop index 0 becomes
                    ' message 1). The checkboxes post it back, and delete, move and copy use it as
                    ' the message number.
                    myrw.Item("ID") = mid + 1
                    myrw.Item("MID") = uids.Item(mid)
                    myrw.Item("Subject") = rw(0).Item("Subject")
                    myrw.Item("From") = rw(0).Item("From")
                    myrw.Item("FromMail") = rw(0).Item("FromMail")
                    myrw.Item("Date") = rw(0).Item("Date")
                    myrw.Item("AttCount") = rw(0).Item("AttCount")
                    ' A message therefore counts as new only on the first fetch after it arrives,
                    ' because that fetch writes it to the cache and the next refresh finds it
                    ' there.
                    myrw.Item("IsNew") = False
                    ds.Tables(0).Rows.Add(myrw)
                Else
                    ' Only the header is fetched, which is enough to fill every column without
                    ' downloading the body.
                    Dim MailMessage As OpenPOP.MIMEParser.Message = ClientPop.GetMessageHeader(mid + 1)
                    Dim md As DateTime
                    Try
                        md = MailMessage.Date
                    Catch ex As Exception
                        md = Now
                    End Try
                    Dim myrow As DataRow
                    myrow = ds.Tables(0).NewRow()
                    myrow.Item("ID") = mid + 1
                    myrow.Item("MID") = uids.Item(mid)
                    myrow.Item("Subject") = MailMessage.Subject
                    myrow.Item("From") = MailMessage.From
                    myrow.Item("FromMail") = MailMessage.FromEmail
                    myrow.Item("Date") = md
                    myrow.Item("AttCount") = MailMessage.AttachmentCount
                    myrow.Item("IsNew") = True
                    ds.Tables(0).Rows.Add(myrow)
                End If
            Else
                Dim MailMessage As OpenPOP.MIMEParser.Message = ClientPop.GetMessageHeader(mid + 1)
                Dim md As Date
                Try
                    md = MailMessage.Date
                Catch ex As Exception
                    md = Now
                End Try
                Dim myrow As DataRow
                myrow = ds.Tables(0).NewRow()
                myrow.Item("ID") = mid + 1
                myrow.Item("MID") = uids.Item(mid)
                myrow.Item("Subject") = MailMessage.Subject
                myrow.Item("From") = MailMessage.From
                myrow.Item("FromMail") = MailMessage.FromEmail
                myrow.Item("Date") = md
                myrow.Item("AttCount") = MailMessage.AttachmentCount
                myrow.Item("IsNew") = True
                ds.Tables(0).Rows.Add(myrow)
            End If
        Next
        Finally
            ' Runs even if the loop throws. ClientPop is Nothing when the connection failed.
            If ClientPop IsNot Nothing Then ClientPop.Disconnect()
        End Try
        ds.WriteXml(Request.PhysicalApplicationPath & "MailXML/" & Me.MailAddress.Replace(".", "_") & ".XML")
        Return ds
    End Function

    ''' <summary>
    ''' Shows one page of the list, newest first. PageNO is 1-based and is stored in the PageID
    ''' label, whose text the next, previous and delete handlers read back on postback. Example: 25
    ''' messages with Mc = 10 and PageNO = 3 gives page index 2, which shows rows 21–25; IsLastPage
    ''' is then true, so Next is disabled.
    ''' </summary>
    Private Sub Bind_MailList(ByVal MyDs As DataSet, ByVal PageNO As Integer)
        Dim myPDS As PagedDataSource = New PagedDataSource
        Dim dv As DataView = MyDs.Tables(0).DefaultView
        dv.Sort = "Date DESC"
        myPDS.DataSource = dv
        myPDS.AllowPaging = True
        myPDS.PageSize = Mc
        myPDS.CurrentPageIndex = PageNO - 1
        PageID.Text = CStr(PageNO)
        If MyDs.Tables(0).Rows.Count = 0 Then
            LnkPrev.Enabled = False
            LnkNext.Enabled = False
        End If
        If myPDS.IsFirstPage Then
            LnkPrev.Enabled = False
        Else
            LnkPrev.Enabled = True
        End If
        If myPDS.IsLastPage Then
            LnkNext.Enabled = False
        Else
            LnkNext.Enabled = True
        End If
        DataList1.DataSource = myPDS
        DataList1.DataBind()
        Dim rw As DataRow()
        ' The new-message count covers the whole list, not only the visible page.
        rw = MyDs.Tables(0).Select("IsNew=true")

        Meg.Text = "共有邮件<font color='#990000'>" & MyDs.Tables(0).Rows.Count & "</font>封/<font color='#990000'>" & rw.Length & "</font>封新邮件"

    End Sub


    ''' <summary>
    ''' Paging reads the cached XML rather than the server, so moving between pages never
    ''' reconnects. The target page is the PageID label text plus or minus one.
    ''' </summary>
    Private Sub LnkNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkNext.Click
        Dim MyDs As New DataSet
        MyDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & Me.MailAddress.Replace(".", "_") & ".XML")
        Bind_MailList(MyDs, CInt(PageID.Text) + 1)
    End Sub

    Private Sub LnkPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkPrev.Click
        Dim MyDs As New DataSet
        MyDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & Me.MailAddress.Replace(".", "_") & ".XML")
        Bind_MailList(MyDs, CInt(PageID.Text) - 1)
    End Sub

    ''' <summary>
    ''' Every row's checkbox shares the name "checkbox", so the browser posts all checked values as
    ''' one comma-separated Request.Form value. The handlers split that value on commas, and each
    ''' value is a row ID (message number).
    ''' </summary>
    Public Function ChickBox(ByVal id As String) As String
        Return " <input type='checkbox' name='checkbox' value='" & id & "'>"
    End Function

    ''' <summary>
    ''' A DBNull or empty subject shows a placeholder. The UID is URL-encoded for the query string
    ''' and then HTML-encoded for the attribute, and the subject text is HTML-encoded.
    ''' </summary>
    Public Function SubStr(ByVal str As Object, ByVal MID As String) As String
        Dim myname As String = "(无主题)"
        If IsDBNull(str) = False Then
            If Not str.ToString = "" Then
                myname = str.ToString()
            End If
        End If
        str = "<font color='#716844'><a href='ReadMail.aspx?ID=" & Server.HtmlEncode(Server.UrlEncode(MID)) & "' target='_blank'>" & Server.HtmlEncode(myname) & "</a></font>"
        Return CType(str, String)
    End Function


    ''' <summary>
    ''' The long date and short time are joined with no separator between them.
    ''' </summary>
    Public Function FormatDate(ByVal YDate As Date) As String
        Return YDate.ToLongDateString + YDate.ToShortTimeString()
    End Function

    ''' <summary>
    ''' Returns the "new" image markup for rows whose IsNew is True, and an empty string otherwise.
    ''' </summary>
    Public Function NewIcon(ByVal isnew As Boolean) As String
        Dim scNew As String
        If isnew Then
            scNew = "<img src='images/new.gif' width='28' height='11'>"
        Else
            scNew = ""
        End If
        Return scNew
    End Function

    ''' <summary>
    ''' Reply link that opens the compose frame with the address URL-encoded into MailTo.
    ''' </summary>
    Public Function re(ByVal address As String) As String
        Return "<a href='MailFrame.aspx?type=NewMail&MailTo=" & Server.HtmlEncode(Server.UrlEncode(address)) & "' target='_blank'>回复</a>"
    End Function

    Public Function FromMail(ByVal address As String) As String
        Return "<a href='MailFrame.aspx?type=NewMail&MailTo=" & Server.HtmlEncode(Server.UrlEncode(address)) & "' target='_blank'><font color='#716844'>" & Server.HtmlEncode(address) & "</font></a>"
    End Function

    ''' <summary>
    ''' Manual refresh: resynchronises with the server and returns to page 1.
    ''' </summary>
    Protected Sub LinkButtonSubtim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButtonSubtim.Click
        Dim ds As DataSet = New DataSet
        ds = GetMailList()
        Bind_MailList(ds, 1)
    End Sub

    Protected Sub LinkButtonSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButtonSet.Click
        Response.Redirect("MailSetUser.aspx")
    End Sub

    ''' <summary>
    ''' Marks each selected message number for deletion on one connection. Under POP3, deletions
    ''' take effect only when the session quits, so the Disconnect must come before GetMailList, or
    ''' the new listing would still contain them.
    ''' </summary>
    Protected Sub LinkButtonDele_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButtonDele.Click
        Dim scID As String = Request.Form("checkbox")
        If Not scID = "" Then
            Dim ClientPop As POPClient = GetConnect(Me.PopServer, Me.UserName, Me.UserPsw)
            If ClientPop Is Nothing Then Exit Sub
            For i As Integer = 0 To scID.Split(","c).Length - 1
                If Not scID.Split(","c)(i).Trim = "" Then
                    ClientPop.DeleteMessage(CInt(scID.Split(","c)(i)))
                End If
            Next
            ClientPop.Disconnect()
            Dim MailListDs As New DataSet
            MailListDs = GetMailList()
            Bind_MailList(MailListDs, CInt(PageID.Text))
            Response.Write("<script defer>alert('" & scID.Split(","c).Length & "个文件删除成功!');</script>")
        Else
            '删除没有选择任何文件时
            Dim MailListDs As New DataSet
            ' Nothing is selected, so the current page is re-bound from the cache without
            ' contacting the server.
            MailListDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & Me.MailAddress.Replace(".", "_") & ".XML")
            Bind_MailList(MailListDs, CInt(PageID.Text))
            Response.Write("<script defer>alert('你没有选中文件!');</script>")
        End If
    End Sub



    ''' <summary>
    ''' Moves the selected messages. Each one is copied by DLMail over its own connection and then
    ''' deleted on this connection, but only if the copy did not fail. Exceptions are swallowed per
    ''' message so one bad message does not stop the rest, and the Disconnect then commits the
    ''' deletions.
    ''' </summary>
    Protected Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move.Click
        Dim scID As String = Request.Form("checkbox")
        ' The connection is opened before the selection is checked, so the empty-selection branch
        ' closes it.
        Dim ClientPop As POPClient = GetConnect(Me.PopServer, Me.UserName, Me.UserPsw)

        If Not scID = "" Then
            Dim i As Integer
            For i = 0 To scID.Split(","c).Length - 1
                If Not scID.Split(","c)(i).Trim = "" Then

                    Try
                        dlFailed = False
                        DLMail(scID.Split(","c)(i))
                        If Not dlFailed Then ClientPop.DeleteMessage(CInt(scID.Split(","c)(i)))
                    Catch ex As Exception

                    End Try
                End If
            Next
            ClientPop.Disconnect()
            Dim MailListDs As New DataSet
            MailListDs = GetMailList()
            Bind_MailList(MailListDs, CInt(PageID.Text))
            Response.Write("<script defer>alert('" & scID.Split(","c).Length & "个文件移动成功!');</script>")
        Else
            If ClientPop IsNot Nothing Then ClientPop.Disconnect()
            Dim MailListDs As New DataSet
            MailListDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & Me.MailAddress.Replace(".", "_") & ".XML")
            Bind_MailList(MailListDs, CInt(PageID.Text))
            Response.Write("<script defer>alert('你没有选中文件!');</script>")
        End If
    End Sub

    ''' <summary>
    ''' Downloads the full message with the given number over its own connection. It saves the last
    ''' body part as an .htm record, stores the recipient and sender lists against the returned
    ''' record id, and writes each real attachment. Any exception sets dlFailed instead of
    ''' propagating.
    ''' </summary>
    Public Sub DLMail(ByVal ID As String)

        Dim connPop As POPClient = Nothing
        Try
            Dim MID As Integer = CInt(ID)
            connPop = GetConnect(Me.PopServer, Me.UserName, Me.UserPsw)
            Dim mime As OpenPOP.MIMEParser.Message = connPop.GetMessage(MID, False)

            Dim MailClass As New AddFile(GetMailBoxId())
            MailClass.Subject = mime.Subject
            MailClass.FileDate = mime.Date
            MailClass.Author = mime.From
            MailClass.Description = Now.ToLongDateString & "转入"
            ' The last MessageBody part is the one saved. WriteFile returns the new record id as a
            ' string, which the Otherfield and attachment calls below convert back to a number.
            Dim TextPage As String = MailClass.WriteFile(mime.MessageBody.Item(mime.MessageBody.Count - 1), ".htm")


            Dim from As String
            Dim bcc As String
            Dim cc As String
            Dim toMail As String
            bcc = String.Empty
            ' Each list is joined with a trailing comma, so two recipients give "a@x,b@y," and an
            ' empty list gives an empty string.
            For Each Item As String In mime.BCC
                bcc = bcc & Item & ","
            Next
            toMail = String.Empty
            For Each Item As String In mime.TO
                toMail = toMail & Item & ","
            Next
            cc = String.Empty
            For Each Item As String In mime.CC
                cc = cc & Item & ","
            Next
            from = mime.From & ","
            Otherfield(CInt(TextPage), "收件人", toMail)
            Otherfield(CInt(TextPage), "抄送", cc)
            Otherfield(CInt(TextPage), "密送", bcc)
            Otherfield(CInt(TextPage), "发件人", from)

            For I As Integer = 0 To mime.AttachmentCount - 1
                Dim Att As OpenPOP.MIMEParser.Attachment = mime.Attachments(I)
                ' Parts flagged NotAttachment are skipped.
                If Att.NotAttachment = False Then
                    Dim af As New AddFile
                    Dim BinaryRead As Byte()
                    Try
                        ' Byte source in order of preference: RawBytes when InBytes is set, then
                        ' DecodedAttachment if it is non-empty, then the raw text encoded with the
                        ' system default code page. Any exception falls back to that last option
                        ' as well.
                        If Att.InBytes Then
                            BinaryRead = Att.RawBytes
                        ElseIf Att.DecodedAttachment.Length > 0 Then
                            BinaryRead = Att.DecodedAttachment
                        Else
                            If Att.ContentType.ToLower = "message/rfc822".ToLower Then
                                ''会遇到此情况
                                BinaryRead = System.Text.Encoding.Default.GetBytes(Att.RawAttachment)
                            Else
                                BinaryRead = System.Text.Encoding.Default.GetBytes(Att.RawAttachment)
                            End If
                        End If
                    Catch ex As Exception
                        BinaryRead = System.Text.Encoding.Default.GetBytes(Att.RawAttachment)
                    End Try

                    If Not Att.ContentFileName = "" Then
                        af.WriteFile_Ext(CLng(TextPage), Att.ContentFileName, BinaryRead, CInt(I))
                    ElseIf Not Att.ContentDescription = "" Then
                        af.WriteFile_Ext(CLng(TextPage), Att.ContentDescription, BinaryRead, CInt(I))
                    Else
                        af.WriteFile_Ext(CLng(TextPage), Att.ContentID, BinaryRead, CInt(I))
                    End If
                End If
            Next

        Catch ex As Exception
            dlFailed = True
        Finally
            If connPop IsNot Nothing Then connPop.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the system parameter keyed by "g" plus the operator uid and returns it as the target
    ''' record id. It returns 0 when the value is missing or empty, and CInt throws on non-numeric
    ''' text, which inside DLMail sets dlFailed.
    ''' </summary>
    Private Function GetMailBoxId() As Integer
        Dim MyConn As New ClsPub
        Dim cnQuatatix As SqlClient.SqlConnection = MyConn.cnQuatatix
        Dim Cls As New ZaltaTro.ClTo_G.Cls_GetSysPara
        Cls.SysPara = "g" & MyConn.Gca.OperationUid
        Dim str As String = Cls.GetSysPara(cnQuatatix)
        cnQuatatix.Close()
        If str Is Nothing = True Then Return 0
        If IsDBNull(str) Then Return 0
        If str = "" Then Return 0
        Return CInt(str)
    End Function
    ''复制
    Protected Sub Copy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Copy.Click
        ' Copy works like move but never deletes, so the server list is unchanged and the page is
        ' re-bound from the cache. The connection opened here is closed at once.
        Dim scID As String = Request.Form("checkbox")
        If Not scID = "" Then
            Dim ClientPop As POPClient = GetConnect(Me.PopServer, Me.UserName, Me.UserPsw)
            If ClientPop IsNot Nothing Then ClientPop.Disconnect()
            For i As Integer = 0 To scID.Split(","c).Length - 1
                If Not scID.Split(","c)(i) = "" Then
                    DLMail(scID.Split(","c)(i))
                End If
            Next
            Dim MailListDs As New DataSet
            MailListDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & Me.MailAddress.Replace(".", "_") & ".XML")
            Bind_MailList(MailListDs, CInt(PageID.Text))
            Response.Write("<script defer>alert('" & scID.Split(","c).Length & "个文件成功复制!');</script>")
        Else
            Dim MailListDs As New DataSet
            ' The address is read back from the session value SetpubValue stored, before it is
            ' used to build the cache path.
            MailAddress = CStr(Session("MailAddress"))
            MailListDs.ReadXml(Request.PhysicalApplicationPath & "MailXML/" & Me.MailAddress.Replace(".", "_") & ".XML")
            Bind_MailList(MailListDs, CInt(PageID.Text))
            Response.Write("<script defer>alert('你没有选中文件!');</script>")
        End If

    End Sub
    '写入附属数据
    Public Sub Otherfield(ByVal Id As Integer, ByVal Name As String, ByVal Value As String)
        ' Stores one name/value pair as an extra field of record Id, under the current user's uid
        ' and password. OfType "1" and SubItems "0" are fixed for every field DLMail writes.
        Dim [MyClass] As New ZaltaTro.ClTo_U.Cls_UpdateOtherField
        Dim MyConn As New GARRAVEX.UserConn.UserConn
        '绑定用户登录参数操作标识,口令
        Dim CnSldapp As SqlClient.SqlConnection = MyConn.GetSqlDBconn
        [MyClass].CID = Id
        [MyClass].OperationUid = MyConn.UserUID
        [MyClass].Password = MyConn.UserPsw
        [MyClass].Name = Name
        [MyClass].OfType = "1"
        [MyClass].SubItems = "0"
        [MyClass].Value = Value
        [MyClass].UpdateOtherField(CnSldapp)
    End Sub
End Class
