Imports GARRAVEX
Imports GARRAVEX.DbFun
Imports GARRAVEX.ProcessMail
Imports GARRAVEX.Catalog

''' <summary>
''' Shows one workflow mail item, identified by the CID, BatChID, Sequence and MailId query values,
''' and records how the current user handles it. On the first request, Page_Load reads the mail's
''' session data, its process rights and its Tel key/value bag. From these it decides which controls
''' show and what text the editor starts with. On a postback, either submit button runs
''' SubMitFunction, which saves the emergency level, borrow type, tag and folder move. It then
''' writes a day-book entry from the editor content. SubMitFunction branches on the visibility and
''' check states that Page_Load set, so the two must follow the same rules.
''' </summary>
Public Class ProcessMail_MailView
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents IMG1 As System.Web.UI.HtmlControls.HtmlImage
    Protected WithEvents MailTitle As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents MailExt As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Select1 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents txtTag As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtFileDate As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents cid As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents EditTag As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents Des As System.Web.UI.WebControls.Label
    Protected WithEvents EditControl1 As HtmlEdit_EditControl
    Protected WithEvents HTMLWer As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents Java As System.Web.UI.WebControls.Label
    Protected WithEvents HTML As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Radio1 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio2 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio3 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents GD As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents BorrowFile1 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Borrow1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents BorrowFile2 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Borrow2 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents BorrowStart As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents ConSent1 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents ConSent2 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents BorrowConSent As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents MailEmy As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents SubMit As System.Web.UI.WebControls.Button
    Protected WithEvents TJZF As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ZF As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Filled from the query string in Page_Load on the first request and again in SubMitFunction;
    ''' a postback leaves them empty until SubMitFunction runs.
    ''' </summary>
    Public ItemCid, ItemBatChID, ItemSequence, MailId, BorrowTypeString As String

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.EditControl1.ControlHeight = 250
        ' These handlers are added before the postback check, so they are present on every render;
        ' the script runs AttachSubmit, posts back, then disables the button so a second click
        ' cannot submit twice.
        Me.SubMit.Attributes.Add("onclick", "AttachSubmit();" + Page.ClientScript.GetPostBackEventReference(Me.SubMit, "Click") & ";this.disabled=true; this.value='提交中...';")
        Me.TJZF.Attributes.Add("onclick", "AttachSubmit();" + Page.ClientScript.GetPostBackEventReference(Me.TJZF, "Click") & ";this.disabled=true; this.value='提交中...';")
        ' Everything below runs only on the first request; postbacks reach the click handlers with
        ' the state set here.
        If Page.IsPostBack Then Exit Sub

        ' Registers this page type so that the Ajax-marked CheckTag can be called from client
        ' script.
        Ajax.Utility.RegisterTypeForAjax(GetType(ProcessMail_MailView))

        ItemCid = Request.QueryString("CID")
        ItemBatChID = Request.QueryString("BatChID")
        ItemSequence = Request.QueryString("Sequence")
        MailId = Request.QueryString("MailId")
        Dim MySession As New MailSession
        ' SetSession runs before the Get* calls that read the same MailId.
        MySession.SetSession(MailId)
        Dim CurrentProcess As String = MySession.GetProcess(MailId)
        Dim CurrentState As Integer = MySession.GetProcessState(MailId)

        Dim mb As New MailBase_More
        Dim Ri() As Integer = mb.GetProcessRight(CurrentProcess)
        ' In a single-line If, both statements after Then are conditional: unless the process is
        ' "归档" or the right at index 2 is 5 or 7, the archive choice is hidden and Radio3 is
        ' pre-checked.
        If (CurrentProcess <> "归档") And (Ri(2) <> 5) And (Ri(2) <> 7) Then GD.Visible = False : Radio3.Checked = True

        ' Tel holds named values for this mail, such as BorrowType, Emy, ZFright and type; each is
        ' read through MyItem.
        Dim tel As New DbFun.ArrayValue(MySession.GetTel(MailId))
        BorrowTypeString = tel.MyItem("BorrowType")

        ' The emergency list is offered only while the process is "提交", the state is 1 and no Emy
        ' value is stored yet.
        If CurrentProcess = "提交" And CurrentState = 1 And NoEmy(tel.MyItem("Emy")) Then
            BindEmy()
        Else
            MailEmy.Visible = False
        End If
        Des.Text = "" & MySession.GetReceiver(MailId) & "，" & MySession.GetProcess(MailId)
        Dim CatalogB As Catalog.CatalogBase
        Dim Suffix As String
        If MySession.GetProcessDesc(MailId) <> "" Then
            Des.Text += "：" + MySession.GetProcessDesc(MailId)
        End If
        If MySession.GetProcess(MailId) = "阅读" Then
            ' In the "阅读" process, client script clicks the element with id Cxr; the try/catch
            ' ignores its absence.
            Java.Text = "<script>try{document.getElementById('Cxr').click();}catch(e){}</script>"
        End If
        Dim bs As New MailBase
        Dim dt As DataTable = bs.GetMailTo(ItemCid, ItemBatChID)
        ' AndAlso stops at a missing or empty table, so row 0 is read only when it exists; only
        ' the first recipient row's Description is checked for the "转发_" marker.
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 AndAlso dt.Rows(0)("Description").ToString.IndexOf("转发_") > -1 Then
            Me.IMG1.Src = "images/mess_03c.jpg"
            MailTitle.InnerHtml = "流程邮件处理单(转发邮件)"
            ' The description is JavaScript-encoded because it is placed inside a single-quoted
            ' string in the attribute.
            Me.MailTitle.Attributes.Add("onmouseover", "ShowMeeBox(this,'" & System.Web.HttpUtility.JavaScriptStringEncode(dt.Rows(0)("Description").ToString) & "');")
            Me.MailTitle.Attributes.Add("onmouseout", "HidMessBox();")
            Me.IMG1.Attributes.Add("onmouseover", "ShowMeeBox(this,'" & System.Web.HttpUtility.JavaScriptStringEncode(dt.Rows(0)("Description").ToString) & "');")
            Me.IMG1.Attributes.Add("onmouseout", "HidMessBox();")
        End If
        ' Forward buttons stay only when ZFright is "0", "1" or empty; any other value hides both.
        ' The checks below can still hide them.
        If tel.MyItem("ZFright") = "0" Or tel.MyItem("ZFright") = "1" Or tel.MyItem("ZFright") = "" Then
        Else
            Me.ZF.Visible = False
            TJZF.Visible = False
        End If
        ' Any state other than 1 gives a view-only page: the editor table and all submit and
        ' forward buttons are hidden.
        If CurrentState <> 1 Then
            Me.HTMLWer.Visible = False
            SubMit.Visible = False
            ZF.Visible = False
            TJZF.Visible = False
        End If

        If CurrentProcess = "提交" Then
            ZF.Visible = False
            TJZF.Visible = False
        End If
        ' BorrowVisble may replace this src with BorrowExt.aspx for borrow mail.
        MailExt.Attributes.Add("src", "MailExt.aspx?Cid=" & ItemCid & "&BatChID=" & ItemBatChID & "&Sequence=" & ItemSequence & "&MailId=" & MailId)
        BorrowVisble()
        ' A borrow request preselects the electronic option. The exception is a catalog Suffix of
        ' "#archive" in any case; "#ARCHIVE" lowercases to match. Then only the second option
        ' remains and the editor starts with the matching request text.
        If tel.MyItem("type").Contains("BorrowStart") Then
            BorrowConSent.Visible = False
            CatalogB = New CatalogBase
            Suffix = CatalogB.Get_Catalog_Columns_Value(ItemCid, "Suffix")
            If Suffix.ToLower = "#archive" Then
                Borrow1.Visible = False
                BorrowFile1.Checked = False
                BorrowFile2.Checked = True
                Me.EditControl1.content_innerHTML = "申请借阅原文"
            Else
                BorrowFile1.Checked = True
                Me.EditControl1.content_innerHTML = "申请借阅电子文档"
            End If
        ElseIf tel.MyItem("type").Contains("BorrowConsent") Then
            BorrowStart.Visible = False
            If BorrowTypeString = "1" Then
                Me.EditControl1.content_innerHTML = "同意借阅电子文档，并已随本邮件发送，请阅读附件。"
            Else
                Me.EditControl1.content_innerHTML = "同意借阅原文，请与我预约办理借阅手续的时间。"
            End If
        Else
            BorrowStart.Visible = False
            BorrowConSent.Visible = False
        End If
        EidtTagIf(CurrentProcess)
    End Sub

    ''' <summary>
    ''' Reads Tel again from the query MailId. Any type containing "Borrow" matches, which covers
    ''' both BorrowStart and BorrowConsent. It then retitles the page, lowers the editor from 250 to
    ''' 150, points MailExt at BorrowExt.aspx and hides forwarding.
    ''' </summary>
    Sub BorrowVisble()
        Dim v As String = String.Empty
        Dim MySession As New MailSession
        Dim tel As New DbFun.ArrayValue(MySession.GetTel(Request.QueryString("MailId")))
        v = tel.MyItem("type")
        If v.Contains("Borrow") Then
            ZF.Attributes.CssStyle.Add("display", "none")
            EditControl1.ControlHeight = 150 '设置编辑器的高度
            MailTitle.InnerHtml = "借阅申请"
            MailExt.Attributes.Add("src", "BorrowExt.aspx?Cid=" & ItemCid & "&BatChID=" & ItemBatChID & "&Sequence=" & ItemSequence & "&MailId=" & MailId)
            ZF.Visible = False
            TJZF.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' True for an empty string and also for Nothing, because VB string equality treats Nothing as
    ''' equal to String.Empty.
    ''' </summary>
    Function NoEmy(ByVal Emy As String) As Boolean
        Dim flag As Boolean
        If Emy = String.Empty Then
            flag = True
        Else : flag = False
        End If
        Return flag
    End Function

    Sub BindEmy()
        Dim a As New GARRAVEX.MisTable.Emergency
        MailEmy.DataSource = a.Emy_Get
        MailEmy.DataTextField = "Emergency"
        MailEmy.DataValueField = "Emergency"
        MailEmy.DataBind()
        ' Preselects the last item; with no rows returned, the index becomes -1.
        MailEmy.SelectedIndex = MailEmy.Items.Count - 1
    End Sub

    Protected Sub SubMit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubMit.Click
        SubMitFunction()
        ' After saving, resubmits the opener's first form so it refreshes, then closes this
        ' window. Response.End stops any further page processing.
        Response.Write("<script>try{window.opener.document.forms[0].submit();" + vbCrLf)
        Response.Write("}catch(e){}window.close();</script>")
        Response.End()
    End Sub

    Sub SubMitFunction()
        ItemCid = Request.QueryString("CID")
        ItemBatChID = Request.QueryString("BatChID")
        ItemSequence = Request.QueryString("Sequence")
        MailId = Request.QueryString("MailId")
        Dim miId As Long
        Dim mb As New MailBase
        Dim ARC As String
        '此处值得注意在判断前要把ARC赋一个初值
        ARC = IIf(GD.Visible = False, "", Request("RadioGroup"))

        Dim MySession As New MailSession
        Dim CurrentProcess As String

        CurrentProcess = MySession.GetProcess(MailId)

        ' Uses the visibility from the first request. It stamps the chosen emergency level into
        ' the Tel of every recipient row in the batch by reading Tel, adding Emy, writing it back
        ' with WiteTo and calling Update.
        If CurrentProcess = "提交" And MailEmy.Visible Then
            Dim dt As DataTable = mb.GetMailTo(ItemCid, ItemBatChID)
            Dim dr As DataRow

            For Each dr In dt.Rows

                With New SetMailTo(dr("MailID"))
                    Dim value As New DbFun.ArrayValue(.UpdateMailTo.Tel())
                    value.Add("Emy", MailEmy.Value)
                    .UpdateMailTo.Tel() = value.WiteTo
                    .Update()
                End With
            Next
        End If

        Dim tel As New DbFun.ArrayValue(MySession.GetTel(MailId))
        ' An attachment is appended only when consent is shown, the first consent option is
        ' checked and the stored BorrowType is "1".
        If BorrowConSent.Visible = True And ConSent1.Checked = True And tel.MyItem("BorrowType") = "1" Then
            Dim mba As New MailBase_More
            Call mba.Mail_Attach_Append(ItemCid, ItemBatChID, 0)
        End If
        ' Borrow type is "1" when BorrowFile1 is checked and "2" otherwise. It is written into
        ' every recipient's Tel the same way as the emergency level.
        If BorrowStart.Visible = True Then
            Dim bt As String = String.Empty
            If BorrowFile1.Checked = True Then
                bt = "1"
            Else
                bt = "2"
            End If
            Dim dt As DataTable = mb.GetMailTo(ItemCid, ItemBatChID)
            Dim dr As DataRow

            For Each dr In dt.Rows

                With New SetMailTo(dr("MailID"))
                    Dim value As New DbFun.ArrayValue(.UpdateMailTo.Tel())
                    value.Add("BorrowType", bt)
                    .UpdateMailTo.Tel() = value.WiteTo
                    .Update()
                End With
            Next
        End If

        Dim mbm As New MailBase_More
        Dim Ri() As Integer = mbm.GetProcessRight(CurrentProcess)
        ' Uses the same rule as EidtTagIf, so the tag editor is saved only when it was shown. The
        ' blank option that EidtTagIf adds and preselects leaves Select1 empty, which skips the
        ' folder move.
        If CurrentProcess = "编号" Or Ri(2) = 5 Or Ri(2) = 7 Then
            mb.AddDayBook_EidtTag(Request.QueryString("MailID"), txtTag.Value)
            If Not Select1.Value = "" Then
                Dim uc As New UserConn.UserConn
                Dim scn As SqlClient.SqlConnection = uc.GetSqlDBconn
                Dim cc As New ZaltaTro.ClTo_B.Cls_BHtoFolderID
                cc.CID = Request.QueryString("CID")
                cc.Operation = "TO"
                cc.OperationUid = uc.UserUID
                cc.Password = uc.UserPsw
                cc.ToFolderID = Select1.Value
                ' With Operation "TO", moves this CID to the folder chosen in Select1; the
                ' returned table is not read.
                Dim dt As DataTable = cc.BHtoFolderID(scn)
                scn.Close()

            End If
        End If

        ' CInt throws if MailID is not numeric. The new day-book id is passed to
        ' GetInnerHTML_hasImg and DayBookFile, so the editor HTML and the ARC choice are stored
        ' against that entry.
        miId = mb.NewDayBook(Request.QueryString("CID"), Request.QueryString("BatChID"), _
        Request.QueryString("Sequence"), CInt(Request.QueryString("MailID")))
        mb.DayBookFile(miId, Me.EditControl1.GetInnerHTML_hasImg(miId), ARC)
    End Sub

    ''' <summary>
    ''' When the process is "编号" or the right at index 2 is 5 or 7, it fills the date and cid hidden
    ''' fields. It also loads the folder list with Operation "GET" and zero ids, then appends a
    ''' blank, preselected option. In every other case it hides the tag editor.
    ''' </summary>
    Sub EidtTagIf(ByVal Pro As String)
        Dim mb As New MailBase_More
        Dim Ri() As Integer = mb.GetProcessRight(Pro)
        If Pro = "编号" Or Ri(2) = 5 Or Ri(2) = 7 Then
            txtFileDate.Value = Now.ToShortDateString
            cid.Value = Request.QueryString("CID")
            Dim uc As New UserConn.UserConn
            Dim scn As SqlClient.SqlConnection = uc.GetSqlDBconn
            Dim cc As New ZaltaTro.ClTo_B.Cls_BHtoFolderID
            cc.CID = 0
            cc.Operation = "GET"
            cc.OperationUid = uc.UserUID
            cc.Password = uc.UserPsw
            cc.ToFolderID = 0
            Dim dt As DataTable = cc.BHtoFolderID(scn)
            scn.Close()
            Select1.Controls.Clear()
            Select1.DataTextField = "Subject"
            Select1.DataValueField = "CID"
            Select1.DataSource = dt
            Select1.DataBind()
            Select1.Items.Add("")
            Select1.SelectedIndex = Select1.Items.Count - 1
        Else
            EditTag.Style.Add("display", "none")
        End If
    End Sub

    ''' <summary>
    ''' Callable from client script. It sends the tag to UniqueName with Suffix "Tag" and PID 0 for
    ''' the given CID, and returns whatever Subject holds after that call.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> Function CheckTag(ByVal CID As Long, ByVal Tag As String) As String
        Dim u As New ZaltaTro.ClTo_U.Cls_UniqueName
        Dim uc As New UserConn.UserConn
        Dim scn As SqlClient.SqlConnection = uc.GetSqlDBconn
        u.Suffix = "Tag"
        u.PID = 0
        u.Subject = Tag
        u.CID = CID
        Call u.UniqueName(scn)
        scn.Close()
        Return u.Subject
    End Function

    Protected Sub TJZF_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TJZF.ServerClick
        SubMitFunction()
        ' After saving, the opener's AddFlag is set to 2 and its form is resubmitted, unless the
        ' ptype attribute is "fl". The popup then goes to MailStart.aspx as a forward (type=zf) of
        ' this mail. No Response.End is called here.
        Response.Write("<script>try{var type=window.opener.document.all(""AddFlag"").getAttribute(""ptype"");" + vbCrLf)
        Response.Write("if(type!=""fl""){window.opener.document.all(""AddFlag"").value=2;" + vbCrLf)
        Response.Write("window.opener.document.forms[0].submit();}" + vbCrLf)
        Response.Write("}catch(e){}location='MailStart.aspx?CID=" + ScriptUrlValue(Request.QueryString("CID").ToString) + "&OldMail=" + ScriptUrlValue(Request.QueryString("MailId").ToString) + "&type=zf';</script>")
    End Sub

    ''' <summary>
    ''' URL-encodes a value for use inside a single-quoted script string and forces the apostrophe
    ''' to %27 so it cannot end that string; for example "a b" becomes "a+b".
    ''' </summary>
    Private Shared Function ScriptUrlValue(ByVal value As String) As String
        Return System.Web.HttpUtility.UrlEncode(value).Replace("'", "%27")
    End Function
End Class
