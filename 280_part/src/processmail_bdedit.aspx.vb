Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClToMod.ClsMTConst
Imports ZaltaTro.ClTo_M
Imports ZaltaTro.ClTo_P
Imports ZaltaTro.ClTo_G
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports System.Web.HttpUtility
Imports System.Text


''' <summary>
''' Edits an HTML form template in a rich editor, in one of two modes chosen by the PMID query
''' value: a process-model template when PMID is positive, otherwise a mail form identified by CID
''' and MailId. On first load it fills the recipient list, the state checkboxes and the field list,
''' then decodes the stored GB2312 bytes into the editor. On save it re-encodes the editor HTML,
''' stores it, deletes the form's old control rows, parses the HTML and writes one row per element
''' marked RalveVex="true", plus a link row for ofType 9 and 20 elements. GetProcessMailto must run
''' before GetCataFieldList, whose last entries GetRealMailID later searches; cnn is opened in each
''' Page_Load and closed in Page_Unload.
''' </summary>
Public Class ProcessMail_ProcessMail_BdEdit
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Web 窗体设计器生成的代码 "
    Protected WithEvents butSave As System.Web.UI.WebControls.Button
    Protected WithEvents EditControl1 As HtmlEdit_EditControl
    Protected WithEvents DropDownField As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DpDownPMailto As DropDownList
    Protected WithEvents tdZiLen As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents FCID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents formEdit As System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Profile = Context.Profile
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            ApplicationInstance = Context.ApplicationInstance
        End Get
    End Property

    Private clpub As New ClsPub
    ''' <summary>
    ''' Set at the start of every request in Page_Load, so both the load code and butSave_Click use
    ''' it, and closed in Page_Unload.
    ''' </summary>
    Dim cnn As SqlConnection

#End Region

#Region "页面禁止缓存，客户端恢复时页面重新加载"
    ''' <summary>
    ''' Marks the response as already expired and uncacheable, so going back to the page reloads it
    ''' from the server instead of showing a stale template.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
#End Region

#Region "页面初始化，加载默认的模范并取得模板信息，创建模板文件 "
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPageNoCache()
        ' Runs on postbacks too, because the save handler needs the connection.
        cnn = clpub.cnQuatatix
        If Not Page.IsPostBack Then
            ' An empty array, so the editor opens blank when no stored content is found.
            Dim buffer(-1) As Byte
            ' A missing PMID converts to 0 and selects mail mode.
            If CInt(Request.QueryString("PMID")) > 0 Then
                GetProcessMailto(True)
                GetState(True)
                Dim PMFInfo As New Cls_ProcessModelFormInfo
                PMFInfo.Operation = "Get"
                PMFInfo.Description = ""
                PMFInfo.PMID = Request.QueryString("PMID")
                Dim dt As DataTable = PMFInfo.ProcessModelFormInfo(cnn)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    If Not IsDBNull(dt.Rows(0)("Content")) Then
                        buffer = dt.Rows(0)("Content")
                    End If
                Else
                    ' No template row exists for this PMID, so an empty record with size 0 and no
                    ' content is written.
                    PMFInfo.Operation = "Update"
                    PMFInfo.Size = 0
                    PMFInfo.Content = buffer
                    PMFInfo.ProcessModelFormInfo(cnn)
                End If
            Else
                GetProcessMailto(False)
                GetState(False)
                Dim mfi As New Cls_MailFormInfo
                mfi.Operation = "Get"
                mfi.CID = CInt(Request.QueryString("CID"))
                mfi.MailID = CInt(Request.QueryString("MailId"))
                Dim dt As DataTable = mfi.MailFormInfo(cnn)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    ' The hidden field carries MailFID across the postback, where butSave_Click
                    ' passes it back as mfi.MailFID.
                    FCID.Value = dt.Rows(0)("MailFID")
                    If Not IsDBNull(dt.Rows(0)("Content")) Then
                        buffer = dt.Rows(0)("Content")
                    End If
                End If
            End If
            ' Must follow GetProcessMailto, because it copies that list's items.
            GetCataFieldList()
            EditControl1.content_innerHTML = Cstring(buffer)
        End If
    End Sub

    ''' <summary>
    ''' Adds one checkbox per state row with ID from 5 to 90 inclusive. Each checkbox gets the ID
    ''' "CH" plus the state ID and uses StateName as its label and tooltip. The cell is cleared
    ''' first, so a second call does not duplicate them.
    ''' </summary>
    Private Sub GetState(ByVal f As Boolean)
        Dim mst As New Cls_GetState
        Dim dt As DataTable = mst.GetState(cnn)
        Dim mRow() As DataRow = dt.Select("ID>=5 and ID<=90")
        Dim i As Short
        Dim ck As CheckBox
        tdZiLen.Controls.Clear()
        For i = 0 To mRow.Length - 1
            ck = New CheckBox
            ck.ID = "CH" & mRow(i)("ID")
            ck.InputAttributes.Add("title", mRow(i)("StateName"))
            ck.Text = mRow(i)("StateName")
            tdZiLen.Controls.Add(ck)
        Next
    End Sub

    ''' <summary>
    ''' When f is true, it loads process-model recipients by PMID and stores PMMID as the value.
    ''' Otherwise it loads mail recipients by CID and BatchId and stores MailID. Rows are added in
    ''' Sequence order.
    ''' </summary>
    Private Sub GetProcessMailto(ByVal f As Boolean)
        Dim i As Short, ii As ListItem
        Dim dt As DataTable
        If f Then
            Dim mtp As New Cls_GetProcessMMailto
            mtp.PMID = Request.QueryString("PMID")
            dt = mtp.GetProcessMMailto(cnn)
        Else
            Dim gtm As New Cls_GetMailTo
            gtm.CID = CInt(Request.QueryString("CID"))
            gtm.Batch = CInt(Request.QueryString("BatchId"))
            dt = gtm.GetMailTo(cnn)
        End If
        Dim dr() As DataRow = dt.Select("", "Sequence")
        Dim drr As DataRow
        For i = 0 To dr.Length - 1
            drr = dr(i)
            ' In process mode the shown number is Sequence plus 1. For example, Sequence 2,
            ' Receiver R and Process P shows "3-R(P)", but "2-R(P)" in mail mode.
            ii = DpDownPMailto.Items.Add(drr("Sequence") + IIf(f, 1, 0) & "-" & _
            drr("Receiver") & "(" & drr("Process") & ")")

            If f Then
                DpDownPMailto.Items(DpDownPMailto.Items.Count - 1).Value = drr("PMMID")
            Else
                DpDownPMailto.Items(DpDownPMailto.Items.Count - 1).Value = drr("MailID")
            End If
        Next

        ' An empty result leaves the list empty with nothing selected.
        If dt.Rows.Count > 0 Then
            DpDownPMailto.SelectedIndex = 0
        End If

        ' Both lists call the same client function, dropFieldChange, when changed.
        DpDownPMailto.Attributes.Add("onchange", "javascript:dropFieldChange()")
    End Sub

    ''' <summary>
    ''' First adds one entry per code in strWich(0), named with the name at the same position in
    ''' strWich(5). Then it adds two entries per recipient: name, with value "-n", and name and
    ''' date, with value "-nd". A recipient with value 42 yields "42-n" and "42-nd", so recipient
    ''' entries always fill the last 2×N items.
    ''' </summary>
    Private Sub GetCataFieldList()
        Dim Wichfld() As String = Cls_ProName.strWich(0).Split(",")
        Dim Wichname() As String = Cls_ProName.strWich(5).Split(",")
        Dim i As Short, ii As ListItem
        For i = 0 To Wichfld.Length - 1
            ii = New ListItem(Wichfld(i) + "-" + Wichname(i))
            ii.Value = Wichfld(i)
            DropDownField.Items.Add(ii)
        Next
        For i = 0 To DpDownPMailto.Items.Count - 1
            ii = New ListItem(DpDownPMailto.Items(i).Text + "的姓名")
            ii.Value = DpDownPMailto.Items(i).Value + "-n"
            DropDownField.Items.Add(ii)

            ii = New ListItem(DpDownPMailto.Items(i).Text + "的姓名和日期")
            ii.Value = DpDownPMailto.Items(i).Value + "-nd"
            DropDownField.Items.Add(ii)
        Next

        DropDownField.SelectedIndex = 0
        DropDownField.Attributes.Add("onchange", "javascript:dropFieldChange()")
    End Sub

    ''' <summary>
    ''' Decodes with GB2312, the same encoding butSave_Click writes with, so the text round-trips.
    ''' An empty array returns "".
    ''' </summary>
    Function Cstring(ByRef by() As Byte) As String
        If by.Length > 0 Then
            Dim cbyf As Char()
            Dim cc As Encoding = Encoding.GetEncoding("gb2312")
            cbyf = cc.GetChars(by, 0, by.Length)
            Dim s As String
            s = New String(cbyf)
            Return s
        Else
            Return ""
        End If
    End Function


#End Region


#Region "页面卸载事件处理 "
    Protected Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not cnn Is Nothing Then cnn.Close()
    End Sub
#End Region

#Region "按钮处理 "
    Protected Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click
        ' The editor HTML is stored as GB2312 bytes, and its length is saved as the size.
        Dim bContent() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(EditControl1.content_innerHTML)
        If CInt(Request.QueryString("PMID")) > 0 Then
            Dim pfi As New Cls_ProcessModelFormInfo
            Dim pfci As New Cls_ProcessModelFormControlInfo
            pfi.Operation = "UpdateFile"
            pfi.PMID = Request.QueryString("PMID")
            pfi.Size = bContent.Length
            pfi.Content = bContent
            pfi.Description = ""
            ' The returned row supplies PMFID; if no row comes back, nothing else is written and
            ' the window stays open.
            Dim dt As DataTable = pfi.ProcessModelFormInfo(cnn)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                ' The form's old control rows are deleted before the rows for the current HTML are
                ' inserted, so the stored set matches the template exactly.
                pfci.Operation = "Del_PMFID"
                pfci.PMFID = dt.Rows(0)("PMFID")
                pfci.ProcessModelFormControlInfo(cnn)

                pfci.Operation = "Update"
                dt.Dispose()
                Dim pmdi As New Cls_ProcessMcDInfo
                pmdi.Operation = "Update"
                ' Turns the HTML into a control tree; only direct children of the parsed root are
                ' examined by the loop below.
                Dim c As Control = Page.ParseControl("<%@ Control LinePragmas=""false"" %>" & EditControl1.content_innerHTML)
                Dim hcontrol As HtmlControl, s As Short
                Dim ctr As Control
                For Each ctr In c.Controls
                    ' Keeps only types in the HtmlControls namespace; literal text and other
                    ' controls are skipped.
                    If ctr.GetType().ToString().IndexOf("HtmlControls") > 0 Then
                        hcontrol = ctr
                        If hcontrol.Attributes("RalveVex") = "true" Then
                            ' Counts only marked elements, so sequences run 1, 2, 3 in document
                            ' order.
                            s = s + 1
                            pfci.Sequence = s
                            pfci.OfType = hcontrol.Attributes("ofType")
                            pfci.Name = hcontrol.ID
                            pfci.Value = GetControlValue(hcontrol)
                            pfci.Description = hcontrol.Attributes("Decription")
                            pfci.CanWrite = hcontrol.Attributes("CanWrite")
                            dt = pfci.ProcessModelFormControlInfo(cnn)
                            ' The link row pairs the new PMFcID from the insert with a PMMID. For
                            ' ofType 9 the PMMID comes from the element's attribute; for ofType 20
                            ' it is the part of CanWrite before the first dash, so "15-nd" gives
                            ' 15.
                            If pfci.OfType = 9 Then
                                pmdi.PMMID = hcontrol.Attributes("PMMID")
                                pmdi.PMFcID = dt.Rows(0)("PMFcID")
                                pmdi.ProcessMcDInfo(cnn)
                            ElseIf pfci.OfType = 20 AndAlso pfci.CanWrite.IndexOf("-") > 0 Then
                                pmdi.PMMID = pfci.CanWrite.Split("-")(0)
                                pmdi.PMFcID = dt.Rows(0)("PMFcID")
                                pmdi.ProcessMcDInfo(cnn)
                            End If
                        End If
                    End If
                Next


                ' Resubmits the opener's form1 so it shows the saved data, then closes this popup.
                Response.Write("<script>opener.form1.submit();window.close();</script>")
            End If
        Else
            Dim mfi As New Cls_MailFormInfo
            Dim mfci As New Cls_MailFormControlInfo
            mfi.Operation = "UpdateFile"
            mfi.MailID = CInt(Request.QueryString("MailId"))
            mfi.MailFID = FCID.Value
            mfi.Size = bContent.Length
            mfi.Content = bContent
            mfi.Description = ""
            Dim dt As DataTable = mfi.MailFormInfo(cnn)
            ' When UpdateFile returns no row, the form is saved again with Update, and that result
            ' is used instead.
            If Not dt Is Nothing AndAlso dt.Rows.Count = 0 Then
                mfi.Operation = "Update"
                dt.Dispose()
                dt = mfi.MailFormInfo(cnn)
            End If
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                mfci.Operation = "Del_MailFID"
                mfci.CID = CInt(Request.QueryString("CID"))
                ' Taken from the returned row rather than from FCID.
                mfci.MailFID = dt.Rows(0)("MailFID")
                mfci.MailFormControlInfo(cnn)

                mfci.Operation = "Update"
                dt.Dispose()
                Dim mfdi As New Cls_MailFcDInfo
                mfdi.Operation = "Update"
                Dim c As Control = Page.ParseControl("<%@ Control LinePragmas=""false"" %>" & EditControl1.content_innerHTML)
                Dim hcontrol As HtmlControl, s As Short
                Dim ctr As Control
                For Each ctr In c.Controls
                    If ctr.GetType().ToString().IndexOf("HtmlControls") > 0 Then
                        hcontrol = ctr
                        If hcontrol.Attributes("RalveVex") = "true" Then
                            s = s + 1
                            mfci.Sequence = s
                            mfci.OfType = hcontrol.Attributes("ofType")
                            mfci.Name = hcontrol.ID
                            mfci.Value = GetControlValue(hcontrol)
                            mfci.Description = hcontrol.Attributes("Decription")
                            mfci.CanWrite = hcontrol.Attributes("CanWrite")
                            dt = mfci.MailFormControlInfo(cnn)
                            If mfci.OfType = 9 Then
                                ' The recipient MailID is resolved from the text area value, minus
                                ' its first character, and the PMMID attribute.
                                mfdi.MailID = GetRealMailID(CType(hcontrol, HtmlTextArea).Value.Substring(1), hcontrol.Attributes("PMMID"))
                                mfdi.MFcID = dt.Rows(0)("MFcID")
                                mfdi.MailFcDInfo(cnn)
                            ElseIf mfci.OfType = 20 AndAlso mfci.CanWrite.IndexOf("-") > 0 Then
                                ' ofType 20 resolves it the same way, but from an input text
                                ' element and the part of CanWrite before the dash.
                                mfdi.MailID = GetRealMailID(CType(hcontrol, HtmlInputText).Value.Substring(1), mfci.CanWrite.Split("-")(0))
                                mfdi.MFcID = dt.Rows(0)("MFcID")
                                mfdi.MailFcDInfo(cnn)
                            End If
                        End If
                    End If
                Next


                Response.Write("<script>opener.fSubmitBd();window.close();</script>")
            Else
                ' Neither save returned a row, so the message from mfi is shown and the window
                ' stays open.
                Response.Write("<script>alert('" & mfi.ProErrDes & "')</script>")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns MailID when it equals a recipient list value. Otherwise it returns the value of the
    ''' recipient whose text equals HCtrlValue. Failing that, it looks for a matching recipient
    ''' entry in the field list and takes the number before the dash, so "42-nd" gives 42. It
    ''' returns 0 when nothing matches.
    ''' </summary>
    Private Function GetRealMailID(ByVal HCtrlValue As String, ByVal MailID As Long) As Long
        Dim i As Short, bHv As Boolean, lRet As Long
        For i = 0 To DpDownPMailto.Items.Count - 1
            If CType(DpDownPMailto.Items(i).Value, Integer) = MailID Then
                bHv = True
                Exit For
            End If
        Next
        If bHv = True Then
            lRet = MailID
        Else
            For i = 0 To DpDownPMailto.Items.Count - 1
                If DpDownPMailto.Items(i).Text = HCtrlValue Then
                    lRet = CType(DpDownPMailto.Items(i).Value, Long)
                    Exit For
                End If
            Next
            If lRet = 0 Then
                ' Starts at Count minus 2N, where GetCataFieldList's two-per-recipient entries
                ' begin.
                For i = DropDownField.Items.Count - DpDownPMailto.Items.Count * 2 To DropDownField.Items.Count - 1
                    If DropDownField.Items(i).Text = HCtrlValue Then
                        lRet = DropDownField.Items(i).Value.Split("-")(0)
                        Exit For
                    End If
                Next
            End If
        End If
        Return lRet
    End Function


    ''' <summary>
    ''' Chooses the element class from ofType: 0 to 4 return an input text's Value, 5 a text area's
    ''' InnerText, 6 a select's Value, and 7 "True" or "False" for a checkbox. Any other ofType
    ''' returns "". The element must be the class its ofType names, or the cast throws.
    ''' </summary>
    Private Function GetControlValue(ByVal HControl As HtmlControl) As String
        Dim t As Short = HControl.Attributes("ofType")
        Select Case t
            Case 0, 1, 2, 3, 4
                Dim hct As HtmlInputText = HControl
                Return hct.Value
            Case 5
                Dim hct As HtmlTextArea = HControl
                Return hct.InnerText
            Case 6
                Dim hct As HtmlSelect = HControl
                Return hct.Value
            Case 7
                Dim hct As HtmlInputCheckBox = HControl
                Return hct.Checked.ToString
            Case Else
                Return ""
        End Select
    End Function

#End Region

End Class
