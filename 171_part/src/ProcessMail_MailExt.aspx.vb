Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ProcessMail_MailExt
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents SuffixPhoto As Global.System.Web.UI.WebControls.Image
    Protected WithEvents Subject As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Tag As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MailEmy As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MJId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents FileDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SaveToMailBox As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents MailToFile As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Submit As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents AddAtt As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents File_Edit As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Filled from the CID, BatChID and Sequence query values by Get_Mail_Att_Edit, then placed
    ''' into the dialog URLs built there.
    ''' </summary>
    Public ItemCid As String
    Public ItemBatChID As String
    Public ItemSequence As String

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' The visibility checks run before the postback return, so they apply on every request.
    ''' Loading and binding happen only on the first request; postbacks rebind through the grid and
    ''' Submit handlers instead.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oMailSession As New GARRAVEX.ProcessMail.MailSession
        Dim strProcess As String = oMailSession.GetProcess(Request.QueryString("MailID"))
        Dim TakenTmp, StateTmp As String
        TakenTmp = oMailSession.GetTaken(Request.QueryString("MailID"))
        StateTmp = oMailSession.GetProcessState(Request.QueryString("MailID"))
        ' An empty taken or state value counts as 0, which HasTakenRight treats as allowed. A
        ' non-empty, non-numeric value makes Convert.ToInt32 throw.
        If TakenTmp.ToString = String.Empty Then
            TakenTmp = 0
        Else
            TakenTmp = Convert.ToInt32(TakenTmp)
        End If
        If StateTmp.ToString = String.Empty Then
            StateTmp = 0
        Else
            StateTmp = Convert.ToInt32(StateTmp)
        End If

        ' Add needs a process right level of at least 1 and a taken count below 2. For example,
        ' level 1 with taken "1" keeps AddAtt; taken "2" hides it.
        If HasProcessAddRight(strProcess) And HasTakenRight(TakenTmp) Then '添加
        Else
            AddAtt.Visible = False
        End If

        ' The file-to-archive link stays only for the three listed process names and a taken count
        ' below 2. The first of those names also hides SaveToMailBox just below.
        If (strProcess = "提交" Or strProcess = "归档" Or strProcess = "编号") And TakenTmp < 2 Then
        Else
            MailToFile.Visible = False

        End If
        If strProcess = "提交" Then
            SaveToMailBox.Visible = False
        End If

        If Page.IsPostBack = True Then Return

        Get_Mail_Att_Edit()
        BorrowVisble()
        ' This hides the link through CSS rather than Visible, so the control is still rendered to
        ' the page.
        If HasProcessEditRight(strProcess) = False Then
            SaveToMailBox.Style.Add("display", "none")
        End If
    End Sub
    ''' <summary>
    ''' Looks up the mail's record by MailId and hides three commands with CSS when its "type" item
    ''' contains "Borrow". This runs after Page_Load's Visible checks, so it can only hide more.
    ''' </summary>
    Public Sub BorrowVisble()
        Dim Value As String = String.Empty
        Dim ListuRow As GARRAVEX.DbFun.ArrayValue
        Dim oMailSession As New GARRAVEX.ProcessMail.MailSession
        ListuRow = New GARRAVEX.DbFun.ArrayValue(oMailSession.GetTel(Request.QueryString("MailId")))
        Value = ListuRow.MyItem("type")
        If Value.Contains("Borrow") Then
            SaveToMailBox.Attributes.CssStyle.Add("display", "none")
            MailToFile.Attributes.CssStyle.Add("display", "none")
            AddAtt.Attributes.CssStyle.Add("display", "none")
        End If
    End Sub
    ''' <summary>
    ''' Reads row 0 of the attachment table for the header fields (icon, subject, date, tag), so at
    ''' least one attachment row must exist. The whole table then feeds the grid. It is called again
    ''' after paging, Submit and deletes to rebind.
    ''' </summary>
    Public Sub Get_Mail_Att_Edit()
        ItemCid = Request.QueryString("CID")
        ItemBatChID = Request.QueryString("BatChID")
        ItemSequence = Request.QueryString("Sequence")
        Dim oBase As New GARRAVEX.Catalog.CatalogBase
        Dim oMailBase As New GARRAVEX.ProcessMail.MailBase
        Dim oIcon As New GARRAVEX.ICO.GetCreat
        Dim DtMailAtt As DataTable = oMailBase.GetMail_Attach(ItemCid, ItemBatChID, 0)
        Dim oRow As DataRow = DtMailAtt.Rows(0)
        SuffixPhoto.ImageUrl = oIcon.GetSufImgPath(oRow.Item("Suffix"), 0, 0, 0, "", "32", False)
        Subject.Text = oRow.Item("Subject")
        FileDate.Text = CType(oRow.Item("FileDate"), System.DateTime).ToLongDateString
        Tag.Text = oBase.Get_Catalog_Columns_Value(ItemCid, "Tag").ToString

        ' With fewer than 10 rows, the pager is hidden because it would offer no other page.
        If DtMailAtt.Rows.Count < 10 Then
            File_Edit.PagerStyle.Visible = False
        End If
        ' Stores the suffix of the first attachment in session state for other pages to read.
        Session("FileSuffix") = oRow.Item("Suffix")
        File_Edit.DataSource = DtMailAtt
        File_Edit.DataBind()

        Dim HTMLSession As New GARRAVEX.ProcessMail.MailSession
        Dim TelMail As String = HTMLSession.GetTel(Request.QueryString("MailID"))
        Dim ListuRow As New GARRAVEX.DbFun.ArrayValue(TelMail)
        MJId.Text = ListuRow.MyItem("MJ")
        MailEmy.Text = ListuRow.MyItem("Emy")

        ' If the record parsed by ArrayValue has no "MJ=" or "Emy=" key but contains "|", the
        ' first or second pipe field is used instead. For example, "A|B" gives MJ "A" and Emy "B".
        ' With "A|" the second field is empty, and a missing field's exception is swallowed, which
        ' keeps the earlier value.
        Try
            If (ListuRow.WiteTo.IndexOf("MJ=") = -1) And (TelMail.IndexOf("|") <> -1) Then
                MJId.Text = Split(TelMail, "|")(0)
            End If
            If (ListuRow.WiteTo.IndexOf("Emy=") = -1) And (TelMail.IndexOf("|") <> -1) Then
                MailEmy.Text = Split(TelMail, "|")(1)
            End If
        Catch ex As Exception
        End Try
        ' Query values are passed through JsString because they sit inside a single-quoted
        ' JavaScript literal in an onclick handler.
        AddAtt.Attributes.Add("Onclick", "OpenDialog('MailExt_Add.aspx?ItemID=" & JsString(ItemCid) & "&BatchX=" & JsString(ItemBatChID) & "&Sequence=" & JsString(ItemSequence) & "',400,150);")
        MailToFile.Attributes.Add("Onclick", "OpenDialog('MailToFiles.aspx?CID=" & JsString(ItemCid) & "&BID=" & JsString(ItemBatChID) & "&Sequence=" & JsString(ItemSequence) & "',410,280);")
        SaveToMailBox.Attributes.Add("onclick", "SaveToMailBox();")

    End Sub
    Private Shared Function JsString(ByVal value As Object) As String
        If value Is Nothing Then Return String.Empty
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In value.ToString()
            Select Case c
                Case "'"c, """"c, "\"c, "<"c, ">"c, "&"c, "%"c
                    sb.Append("\u").Append(AscW(c).ToString("x4"))
                Case Else
                    If AscW(c) < 32 OrElse AscW(c) = &H2028 OrElse AscW(c) = &H2029 Then
                        sb.Append("\u").Append(AscW(c).ToString("x4"))
                    Else
                        sb.Append(c)
                    End If
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' An optionally negative run of digits is emitted bare as a JavaScript number. Anything else
    ''' is emitted as a quoted, escaped string. For example, "12" gives 12, "1.5" gives '1.5', and
    ''' Nothing gives ''.
    ''' </summary>
    Private Shared Function JsNumber(ByVal value As Object) As String
        Dim text As String = String.Empty
        If value IsNot Nothing Then text = value.ToString()
        If System.Text.RegularExpressions.Regex.IsMatch(text, "^-?[0-9]+$") Then
            Return text
        End If
        Return "'" & JsString(text) & "'"
    End Function

    ''' <summary>
    ''' Every item is compared, so the last match wins. If no item matches, the current selection is
    ''' left unchanged.
    ''' </summary>
    Public Sub SetHTMLSelect(ByVal HTMLSelect As HtmlControls.HtmlSelect, ByVal Value As String)
        Dim i As Integer = 0
        For i = 0 To HTMLSelect.Items.Count - 1
            If HTMLSelect.Items(i).Value = Value Then
                HTMLSelect.SelectedIndex = i
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same icon lookup as the page header, but at size "16" instead of "32".
    ''' </summary>
    Public Function GetICO(ByVal Suffix As String) As String
        Dim oIcoGetCreat As New GARRAVEX.ICO.GetCreat
        Return oIcoGetCreat.GetSufImgPath(Suffix, 0, 0, 0, "", "16", False)
    End Function

    ''' <summary>
    ''' Runs for each data row. Process, taken and state are looked up again from the session object
    ''' for every row.
    ''' </summary>
    Protected Sub File_Edit_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles File_Edit.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim HTMLSession As New GARRAVEX.ProcessMail.MailSession
            Dim strProcess As String = HTMLSession.GetProcess(Request.QueryString("MailId"))
            Dim TakenTmp As String
            Dim StateTmp_ As Integer
            Dim TmpAction, TmpView As HyperLink
            TakenTmp = HTMLSession.GetTaken(Request.QueryString("MailId"))
            StateTmp_ = HTMLSession.GetProcessState(Request.QueryString("MailId"))
            'Del For State And Taken
            Dim TmpDel As Integer
            If HasProcessDelRight(strProcess) = True And HasTakenRight(TakenTmp) = True Then
                TmpDel = 1
            Else
                TmpDel = 0
            End If

            Dim Img As LinkButton
            ' AndAlso binds more loosely than And, so this reads as delete right AndAlso (Sequence
            ' <> 1 And state = 1). The attachment with Sequence 1 never gets an active delete
            ' link.
            If TmpDel AndAlso e.Item.DataItem("Sequence") <> 1 And HasStateRight(StateTmp_) Then
                ' The delete button is assumed to be the first control of the grid's last column.
                Img = CType(e.Item.Cells(e.Item.Cells.Count - 1).Controls(0), LinkButton)
                Img.Attributes.Add("onclick", "return confirm('你真的要删除吗?')")
            Else
                Dim IMg_ As LinkButton
                IMg_ = CType(e.Item.Cells(e.Item.Cells.Count - 1).Controls(0), LinkButton)
                IMg_.Text = "-"
                IMg_.Enabled = False
            End If
            'End

            'Edit And View
            TmpAction = CType(e.Item.Cells(e.Item.Cells.Count - 3).Controls(1), HyperLink)
            ' Edit is the third-from-last column and view the second-from-last. Both read
            ' Controls(1) because a literal precedes each hyperlink in its template.
            TmpView = CType(e.Item.Cells(e.Item.Cells.Count - 2).Controls(1), HyperLink)
            Dim TmpEdit As Integer
            If HasProcessEditRight(strProcess) = True And HasTakenRight(TakenTmp) = True Then
                TmpEdit = 1
            Else
                TmpEdit = 0
            End If
            ' Edit needs right level 2 or more, a taken count below 2 and state 1. Viewing is also
            ' enabled only on that path, and only when ClsPub.HasActiveX is set.
            If TmpEdit And HasStateRight(StateTmp_) Then
                TmpAction.Attributes.Add("onclick", "OpenDialog('MailExt_change.aspx?ItemID=" & JsString(Request.QueryString("CID")) & "&BatchX=" & JsString(Request.QueryString("BatChID")) & "&SequenceX=" & JsString(e.Item.DataItem("Sequence")) & "',370,200);")
                If ClsPub.HasActiveX Then
                    TmpView.Attributes.Add("onclick", "javascript:Openfile(window.dialogArguments,'" & ClsPub.SV & "','" & ClsPub.DB & "','" & ClsPub.OperationUid & "','" & JsString(Request.QueryString("CID")) & "'," & JsNumber(e.Item.DataItem("Sequence")) & "," & JsNumber(Request.QueryString("BatChID")) & ",false)")
                Else
                    TmpView.Text = "-"
                    TmpView.Enabled = False
                End If
            Else

                TmpAction.Text = "-"
                TmpAction.Enabled = False
                TmpView.Text = "-"
                TmpView.Enabled = False
            End If
            'Edit And View End

            Dim TmpSave As HyperLink
            ' The open link is the fourth control of the first column. By default it points to
            ' ReadFile.aspx, with the target chosen by gOType.
            TmpSave = CType(e.Item.Cells(0).Controls(3), HyperLink)
            TmpSave.NavigateUrl = "../file/ReadFile.aspx?CID=" & Request.QueryString("CID") & "&BatchID=" & Request.QueryString("BatChID") & "&Sequence=" & e.Item.DataItem("Sequence")
            If gOType(e.Item.DataItem("Suffix")) = "_blank" Then
                TmpSave.Target = "_blank"
            Else
                TmpSave.Target = "_self"

            End If
            ' Only .htm and .html attachments reach this block. When the process right level is
            ' exactly 0, the link is replaced by a script that opens openFile.aspx in a
            ' full-screen modeless dialog.
            If System.Array.IndexOf(".htm.html".Split(New Char() {"."c}, System.StringSplitOptions.RemoveEmptyEntries), e.Item.DataItem("Suffix").ToString.ToLower.TrimStart("."c)) <> -1 Then
                Dim ConnTmp As New GARRAVEX.UserConn.UserConn
                Dim ThisMailBase As New GARRAVEX.ProcessMail.MailBase_More
                Dim Rig() As Integer = ThisMailBase.GetProcessRight(strProcess)
                If Rig(0) = 0 Then
                    Dim SaveTmp As String = "../File/openFile.aspx?SV=" & ConnTmp.SerSVName & "&DB=" & ConnTmp.SerDBName & "&CID=" & JsString(Request.QueryString("CID")) & "&BatchID=" & JsString(Request.QueryString("BatChID")) & "&Sequence=" & JsString(e.Item.DataItem("Sequence").ToString)
                    TmpSave.NavigateUrl = "javascript:void(window.showModelessDialog('" & SaveTmp & "',window,'dialogHeight:'+window.screen.Height+'; dialogWidth:'+window.screen.width+'; dialogTop: 0px; dialogLeft: 0px; edge: Raised; center: Yes; help: Yes; resizable: Yes; status: Yes; scroll: no;'))"
                    TmpSave.Target = "_self"
                End If
            End If

            'End
        End If
    End Sub
    ''' <summary>
    ''' The suffix is lowercased and stripped of leading dots, then looked up in the split list. For
    ''' example, ".HTML" becomes "html" and gives "_blank", while ".txt" gives "_self".
    ''' </summary>
    Public Function gOType(ByVal suf As String) As String
        If System.Array.IndexOf(".htm.html.gif.ico.mht.gd.sep.lst.bat.xml.png.vb.cs.xml.docx".Split(New Char() {"."c}, System.StringSplitOptions.RemoveEmptyEntries), suf.ToLower.TrimStart("."c)) > -1 Then
            Return "_blank"
        Else
            Return "_self"
        End If
    End Function
    ''' <summary>
    ''' Paging relies on rebinding, because postbacks skip the bind in Page_Load.
    ''' </summary>
    Protected Sub File_Edit_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles File_Edit.PageIndexChanged
        File_Edit.CurrentPageIndex = e.NewPageIndex
        Get_Mail_Att_Edit()
    End Sub

    Protected Sub Submit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Submit.Click
        Get_Mail_Att_Edit()
    End Sub
    ''' <summary>
    ''' Right levels are cumulative on the first array element: read at 0 or more, add at 1, edit at
    ''' 2, delete at 3. For example, level 2 passes read, add and edit but fails delete.
    ''' </summary>
    Public Function HasProcessReadRight(ByVal Process As String) As Boolean
        Dim PMailBase As New GARRAVEX.ProcessMail.MailBase_More
        Dim Right() As Integer = PMailBase.GetProcessRight(Process)
        If Right(0) >= 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function HasProcessAddRight(ByVal Process As String) As Boolean
        Dim PMailBase As New GARRAVEX.ProcessMail.MailBase_More
        Dim Right() As Integer = PMailBase.GetProcessRight(Process)
        If Right(0) >= 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function HasProcessEditRight(ByVal Process As String) As Boolean
        Dim PMailBase As New GARRAVEX.ProcessMail.MailBase_More
        Dim Right() As Integer = PMailBase.GetProcessRight(Process)
        If Right(0) >= 2 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function HasProcessDelRight(ByVal Process As String) As Boolean
        Dim PMailBase As New GARRAVEX.ProcessMail.MailBase_More
        Dim Right() As Integer = PMailBase.GetProcessRight(Process)
        If Right(0) >= 3 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Accepts a string or number. An empty value counts as 0. Only counts below 2 pass, so 0 and 1
    ''' give True and 2 gives False.
    ''' </summary>
    Public Function HasTakenRight(ByVal Taken As Object) As Boolean
        Dim TmpInt As Integer = 0
        If Taken.ToString <> String.Empty Then
            TmpInt = Convert.ToInt32(Taken)
        End If
        If (TmpInt < 2) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Only state 1 allows delete, edit and view on grid rows.
    ''' </summary>
    Public Function HasStateRight(ByVal State As Integer) As Boolean
        If State = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The sequence passed is the row's position in the full data source plus one, so the first
    ''' attachment is 1.
    ''' </summary>
    Protected Sub File_Edit_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles File_Edit.DeleteCommand
        Dim oMailBase As New GARRAVEX.ProcessMail.MailBase
        oMailBase.DelMail_Att(Request.QueryString("Cid"), Request.QueryString("BatChID"), e.Item.DataSetIndex + 1)
        ' When the only row on the last page is deleted, and that page is not the first, the grid
        ' steps back one page before rebinding. For example, with 3 pages at index 2 holding 1
        ' item, 3 - 2 = 1, so the index becomes 1.
        If (File_Edit.PageCount - File_Edit.CurrentPageIndex = 1) And File_Edit.Items.Count = 1 And File_Edit.CurrentPageIndex <> 0 Then
            File_Edit.CurrentPageIndex -= 1
        End If
        Get_Mail_Att_Edit()

    End Sub

End Class
