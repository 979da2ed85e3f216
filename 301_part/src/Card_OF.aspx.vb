Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ZaltaTro
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClToKit

Partial Public Class Property_Card_OF : Inherits System.Web.UI.Page : Implements System.Web.SessionState.IRequiresSessionState

    Dim CID As Long
    Dim clPub As New ClsPub
    Dim GetOF As ZaltaTro.ClTo_G.Cls_GetOtherField
    Dim db_rs As DataTable
    Dim cnn As SqlClient.SqlConnection

    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    ''' <summary>
    ''' Builds one table row per custom field of card CID, then saves the posted values when tType
    ''' is "Save". db_rs is filled here and is the table that Page_Save walks afterwards, so both
    ''' use the same row order.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' 在此处放置用户代码以初始化页面
        SetPageNoCache()
        Dim f_Name As String
        Dim seq As Short
        Dim otRight As Short

        cnn = clPub.cnQuatatix
        ' The hidden FirstName field holds the opposite of the prefix given to the rendered
        ' inputs. On a Save post, flipping it back yields the prefix the browser actually posted,
        ' so the rebuilt inputs keep those names. On any other post, the prefix alternates. A
        ' value other than "OFM_" flips to "OFM_".
        f_Name = FirstName.Value

        Dim tType As String = Request.Form("tType")
        Dim GetOfR As New ZaltaTro.ClTo_G.Cls_GetOtherFieldRefer
        Dim FromID As Short
        Dim Rig As Boolean

        ' RIG in the query string decides whether each row gets an authorise link in its third
        ' cell.
        If Request.QueryString("RIG") IsNot Nothing Then Rig = CBool(Request.QueryString("RIG"))

        If tType = "Save" Then f_Name = IIf(f_Name = "OFM_", "OSM_", "OFM_")
        ' A missing form field is Nothing, which VB compares equal to "", so the query-string
        ' Ptype is used then.
        If tType = "" Then tType = Request.QueryString("Ptype")
        ' The form CID wins. The query-string CID is used only when the form gives 0 or nothing.
        CID = CLng(Request.Form("CID"))

        If CID = 0 Then CID = CLng(Request.QueryString("CID"))
        Select Case tType
            ' Looks up the source card referred to by PID. A null fromcid becomes 0. If there is
            ' no reference row, db_rs stays empty and no rows are rendered.
            Case "mireMexAddFile"
                '添加有文件的自定义字段
                GetOfR.CID = CLng(Request.QueryString("PID"))
                db_rs = GetOfR.GetOtherFieldRefer(cnn)
                If db_rs.Rows.Count > 0 Then
                    FromID = IIf(IsDBNull(db_rs.Rows(0).Item("fromcid")), 0, db_rs.Rows(0).Item("fromcid"))
                    Chanfrom_Of(FromID)
                End If
            Case "CopyOf"
                ' Val turns a missing or non-numeric FromID into 0 rather than raising an error.
                Chanfrom_Of(Val(Request.Form("FromID")))
            Case Else
                If CID > 0 Then
                    GetOF = New ZaltaTro.ClTo_G.Cls_GetOtherField
                    GetOF.CID = CID
                    db_rs = GetOF.GetOtherField(cnn)
                Else
                    ' With no card id, the jump skips rendering, saving and the FirstName update.
                    GoTo HH
                End If
        End Select
        If db_rs.Rows.Count > 0 Then
            For seq = 0 To db_rs.Rows.Count - 1
                With db_rs.Rows(seq)
                    Dim Tr As New TableRow
                    ' The name label uses the "OFN_" prefix, and the value input uses f_Name plus
                    ' the same row index. Page_Save reads the inputs back by that index alone.
                    Dim ID As String = "OFN_" & seq
                    Dim Td As New TableCell
                    Td.Width = New Unit("25%")
                    Dim lbl As Control = New Label

                    CType(lbl, Label).ID = ID
                    CType(lbl, Label).Text = System.Web.HttpUtility.HtmlEncode(CStr(.Item("Name")))
                    Td.Controls.Add(lbl)
                    Tr.Cells.Add(Td)

                    ID = f_Name & seq
                    Td = New TableCell
                    Td.Width = New Unit("67%")

                    '官取权限码含有4位是可以修改的。
                    otRight = IIf(.Item("otright") > 1000, .Item("otright") - 16384, .Item("otright"))
                    ' OfType selects the input built for the value cell. Most cases only create it
                    ' and leave the ID, view state and placement to the shared steps after the
                    ' Select.
                    Select Case .Item("OfType").ToString
                        Case 0
                            lbl = New Label
                            CType(lbl, Label).Text = "￥"
                            Td.Controls.Add(lbl)
                            lbl = New TextBox
                            If IsNumeric(.Item("Value")) Then
                                ' Non-numeric money values leave the box empty. Numeric ones show
                                ' thousands separators and two decimals, e.g. 1234.5 becomes
                                ' "1,234.50".
                                CType(lbl, TextBox).Text = Format(CDbl(.Item("Value")), "#,##0.00")
                            End If
                            CType(lbl, TextBox).Attributes.Add("lang", otRight)
                        Case 1
                            lbl = New TextBox
                            CType(lbl, TextBox).Style.Add("width", "100%")
                            CType(lbl, TextBox).Text = .Item("Value")
                            CType(lbl, TextBox).ToolTip = .Item("Value")
                            If (otRight And 4) = 0 Then
                                CType(lbl, TextBox).Attributes.Add("title", "原文:" & .Item("Value"))
                            End If
                            CType(lbl, TextBox).Attributes.Add("lang", otRight)
                        Case 2
                            lbl = New TextBox
                            If IsNumeric(.Item("Value")) Then
                                CType(lbl, TextBox).Text = .Item("Value")
                            End If
                            CType(lbl, TextBox).Attributes.Add("lang", otRight)
                        Case 3
                            lbl = New TextBox
                            CType(lbl, TextBox).Style.Add("width", "25%")
                            If IsDate(.Item("Value")) Then
                                CType(lbl, TextBox).Text = CDate(.Item("Value")).ToShortDateString
                            End If

                            CType(lbl, TextBox).Attributes.Add("lang", otRight)
                            ' The date box gets its ID and is added to the cell here, so that its
                            ' ClientID is final before the datepicker script refers to it.
                            lbl.ID = ID
                            Td.Controls.Add(lbl)
                            lbl.EnableViewState = False
                            CType(lbl, TextBox).ToolTip = "1901-1-1~2099-12-31"
                            CType(lbl, TextBox).Attributes.Add("onblur", "TestIsDate2(this)")

                            ' Clearing ID stops the shared step below from renaming this control.
                            ID = ""
                            Dim st As New System.Text.StringBuilder()
                            st.AppendLine("<script type=""text/javascript"">")
                            st.AppendLine("$(function() {")
                            st.AppendLine("$('#" & lbl.ClientID & "').datepicker();")
                            st.AppendLine("});")
                            st.AppendLine("</script>")
                            ' The key includes the ClientID, so each date field registers its own
                            ' startup script instead of only the first one being kept.
                            ClientScript.RegisterStartupScript(ClientScript.GetType, "myscript_" & lbl.ClientID, st.ToString)
                        Case 4
                            lbl = New TextBox
                            CType(lbl, TextBox).Style.Add("width", "25%")
                            If IsDate(.Item("Value")) Then
                                CType(lbl, TextBox).Text = CDate(.Item("Value")).ToLongTimeString
                            End If
                            CType(lbl, TextBox).Attributes.Add("lang", otRight)
                        Case 5
                            lbl = New TextBox
                            CType(lbl, TextBox).Style.Add("width", "100%")
                            CType(lbl, TextBox).TextMode = TextBoxMode.MultiLine
                            CType(lbl, TextBox).Text = .Item("Value")
                            CType(lbl, TextBox).ToolTip = .Item("Value")
                            If (otRight And 4) = 0 Then
                                CType(lbl, TextBox).Attributes.Add("title", "原文:" & .Item("Value"))
                            End If
                            CType(lbl, TextBox).Attributes.Add("lang", otRight)
                        Case 6
                            lbl = New DropDownList
                            Dim j As Short
                            ' SubItems is a comma-separated option list. The option equal to the
                            ' stored value is selected.
                            Dim tsub() As String = .Item("SubItems").ToString.Split(",")
                            With CType(lbl, DropDownList)
                                For j = 0 To tsub.Length - 1
                                    .Items.Add(tsub(j))
                                    If db_rs.Rows(seq).Item("Value") = tsub(j) Then .SelectedIndex = j
                                Next
                                ' After the loop, j equals the option count, which is the index of
                                ' the blank option added here. For example, with SubItems "A,B"
                                ' and value "C", the options are A, B and blank, and j = 2 selects
                                ' the blank.
                                .Items.Add("")
                                If db_rs.Rows(seq).Item("Value") <> .SelectedValue Then .SelectedIndex = j
                                .Attributes.Add("lang", otRight)
                            End With
                        Case 7
                            lbl = New HtmlInputCheckBox
                            If Not IsDBNull(.Item("Value")) Then
                                ' The box is ticked only when the value is numerically 1.
                                ' Page_Save writes 1 back when the box posts "on".
                                If Val(.Item("Value")) = 1 Then CType(lbl, HtmlInputCheckBox).Checked = True
                            End If
                            CType(lbl, HtmlInputCheckBox).Attributes.Add("lang", otRight)
                        Case 8
                            lbl = New TextBox
                            CType(lbl, TextBox).Style.Add("width", "80%")
                            CType(lbl, TextBox).Text = .Item("Value")
                            CType(lbl, TextBox).ToolTip = .Item("Value")
                            If (otRight And 4) = 0 Then
                                CType(lbl, TextBox).Attributes.Add("title", "原文:" & .Item("Value"))
                            End If
                            CType(lbl, TextBox).Attributes.Add("lang", otRight)
                            ' The text box is placed in the cell here, because lbl is reused for
                            ' the button that follows.
                            lbl.ID = ID
                            lbl.EnableViewState = False
                            Td.Controls.Add(lbl)

                            lbl = New HtmlInputButton("button")
                            CType(lbl, HtmlInputButton).Value = "多选…"
                            ' The button hands the text box's ID and the JavaScript-encoded option
                            ' list to ShowWbxz.
                            CType(lbl, HtmlInputButton).Attributes.Add("onclick", "ShowWbxz(" & ID & ",'" & System.Web.HttpUtility.JavaScriptStringEncode(.Item("SubItems").ToString) & "');")
                            CType(lbl, HtmlInputButton).Attributes.Add("lang", otRight)
                            ' Leaves the button without an assigned ID, so only the text box
                            ' carries the f_Name name.
                            ID = ""
                        Case Else
                    End Select
                    If ID <> "" Then lbl.ID = ID
                    lbl.EnableViewState = False
                    Td.Controls.Add(lbl)
                    Tr.Cells.Add(Td)

                    Td = New TableCell
                    ' The third cell carries the raw otright value, before the 16384 adjustment.
                    Td.Attributes.Add("lang", .Item("otright"))
                    Td.HorizontalAlign = HorizontalAlign.Right
                    Td.Width = New Unit("8%")

                    If Rig Then
                        lbl = New HtmlAnchor
                        With CType(lbl, HtmlAnchor)
                            .InnerText = "授权"
                            ' Sequence identifies the field to SetRight, just as it identifies the
                            ' field for the value update in Page_Save.
                            .HRef = "javascript:SetRight(" & db_rs.Rows(seq).Item("Sequence") & ")"
                        End With
                        Td.Controls.Add(lbl)
                    End If
                    Tr.Cells.Add(Td)

                    Table1.Rows.Add(Tr)
                End With
            Next
        End If
        ' The save runs after the rows are built, so it relies on db_rs being loaded. That happens
        ' only when CID is above 0 and tType is not one of the copy types.
        If tType = "Save" Then Page_Save()
        FirstName.Value = IIf(f_Name = "OFM_", "OSM_", "OFM_")
HH:
    End Sub


    ''' <summary>
    ''' Copies the field definitions of card fromID into the current card. The source server and
    ''' database are taken from the current connection, so the copy stays within the same database.
    ''' db_rs is then reloaded so that the render loop shows the new fields.
    ''' </summary>
    Private Sub Chanfrom_Of(ByVal fromID As Integer)
        Dim updOF As New ClTo_U.Cls_UpdateOtherFieldRefers
        updOF.CID = CID
        updOF.FromServerName = cnn.DataSource
        updOF.FromDatabaseName = cnn.Database
        updOF.FromCID = fromID
        updOF.UpdateOtherFieldRefers(cnn)

        GetOF = New ZaltaTro.ClTo_G.Cls_GetOtherField
        GetOF.CID = CID
        db_rs = GetOF.GetOtherField(cnn)
    End Sub

    Private Sub Page_Save()
        Dim otRight As Short

        Dim i As Short
        Dim v As String
        Dim f_Name As String

        Dim upOF As New ClTo_U.Cls_UpdateOtherFieldValue

        ' Reads the FirstName value as posted, before Page_Load overwrites it, so the flip gives
        ' the prefix used by the inputs that were submitted.
        f_Name = IIf(FirstName.Value = "OFM_", "OSM_", "OFM_")
        upOF.CID = CID

        For i = 0 To db_rs.Rows.Count - 1
            With db_rs.Rows(i)
                ' Uses the same otright adjustment as rendering. Rows whose result is 0 are never
                ' written.
                otRight = IIf(.Item("otright") > 1000, .Item("otright") - 16384, .Item("otright"))
                If otRight <> 0 Then
                    upOF.Sequence = .Item("Sequence")
                    ' Form keys are the prefix plus the row index, which is valid only while db_rs
                    ' keeps the order it had when the page was rendered.
                    v = Request.Form(f_Name & i)

                    Select Case .Item("OfType").ToString
                        Case 4
                            If IsDate(v) Then
                                ' Time values are normalised to the long time format, and anything
                                ' that is not a date is stored as blank.
                                v = CDate(v).ToLongTimeString
                            Else
                                v = ""
                            End If
                        Case 7
                            ' Only a ticked box posts "on". An unticked box posts nothing, so it
                            ' is stored as blank.
                            v = IIf(v = "on", 1, "")
                    End Select
                    upOF.Value = v
                    upOF.UpdateOtherFieldValue(cnn)
                End If
            End With
        Next i
        ' Increments isClose in the parent window after every field has been written.
        Response.Write("<Script>window.parent.isClose++</Script>")
    End Sub

    ''' <summary>
    ''' Closes the connection opened in Page_Load, even when the page returned early through HH.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        If cnn IsNot Nothing Then cnn.Close()
    End Sub

End Class
