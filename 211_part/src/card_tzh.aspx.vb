Imports ZaltaTro
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Page that shows one catalog item's properties as a two-column table of labels and inputs built
''' at run time. On postback it writes the edited values back through the update helper objects. It
''' also exposes Ajax methods that the client script can call.
''' </summary>
Public Class Property_Card_TZH
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Table1 As System.Web.UI.WebControls.Table
    Protected WithEvents FirstName As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Path As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Iframe As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents FormBZ As System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Item key, read from the ItemID query value; every loader and updater on the page is keyed by
    ''' it.
    ''' </summary>
    Protected CID As Long '鍵值
    Private clPub As New ClsPub '包含一些公用的过程和函数
    Private pdI As New ClTo_P.Cls_PropDispInfo '属性项显示信息
    ''' <summary>
    ''' Kind is set only when the catalog Suffix begins with a dot, otherwise it stays 0. Kind 0
    ''' adds the double-click and button helpers, Kind 1 gives Emergency two fixed choices, and Kind
    ''' 3 or 4 shows Emergency as a text box. Mode decides whether QZH stays locked.
    ''' </summary>
    Private Kind, Mode As Int16
    Private GetOF As ClTo_G.Cls_GetOtherField
    Private GetRight As New ClTo_G.Cls_GetRight
    ''' <summary>
    ''' First holds the display-info table, then is reassigned to the other-field table. theSave and
    ''' the Else branch of the field loop both filter that second table by field name.
    ''' </summary>
    Dim db_rs As DataTable
    ''' <summary>
    ''' Taken from clPub.cnQuatatix at the start of each request and closed in Page_Unload; dltag
    ''' also assigns it.
    ''' </summary>
    Dim cnn As SqlConnection

#Region "页处理 - 私有函数"
    ''' <summary>
    ''' Dates expiry in the past and sends no-cache headers so the browser fetches the card fresh
    ''' each time. Buffering keeps the script blocks that theSave writes in the same response.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    ''' <summary>
    ''' Callers pass the Control returned by intoCL; OfType 1 and 2 both produce a TextBox, so the
    ''' implicit conversion holds for every field sent here.
    ''' </summary>
    Private Sub SetReadOnly(ByVal tNc As TextBox)
        tNc.ReadOnly = True
        tNc.ForeColor = Drawing.Color.DarkOliveGreen
    End Sub
#End Region

#Region "窗体载入/退出处理"
    ''' <summary>
    ''' Order matters: the display info, catalog row, other fields and rights are all loaded before
    ''' the postback save, because theSave needs the field list, the old catalog values and
    ''' GetRight.CanWrite. After that the table is built.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Iframe.Value = Request.QueryString("Iframe")
        cnn = clPub.cnQuatatix
        Ajax.Utility.RegisterTypeForAjax(GetType(Property_Card_TZH))
        SetPageNoCache()

        Dim sType As String = Request.QueryString("Ty")
        CID = Request.QueryString("ItemID") '取回参数
        Dim GetAP As New ClTo_G.Cls_GetAllPath
        GetAP.CID = CID
        Path.Value = GetAP.GetAllPath(cnn) '获取物理路径

        '取P0、P1是否可修改的标志
        pdI.CID = CID
        pdI.Operation = "GetDisp"
        db_rs = pdI.PropDispInfo(cnn)
        ' FieldName and DispName are parallel comma lists read from the first row only, so an
        ' empty result table fails here.
        Dim tFCN As String = db_rs.Rows(0).Item("FieldName").ToString
        Dim sFCN() As String = tFCN.Split(",")
        Dim TFN As String = db_rs.Rows(0).Item("DispName").ToString
        Dim sTFN() As String = TFN.Split(",")
        Dim i, SorO As Int16
        ' Only the ones digit of SorO is tested below; for example SorO 21 gives 21 Mod 10 = 1, so
        ' explicit names are passed to pName.
        SorO = db_rs.Rows(0).Item("SorO")

        Dim mRow As DataRow
        clPub.Gca.CID = CID
        mRow = clPub.Gca.GetCatalog(cnn).Rows(0)

        ' IndexOf returning 0 means the suffix starts with a dot; any other suffix leaves Kind at
        ' its default of 0.
        If mRow.Item("Suffix").ToString.IndexOf("."c) = 0 Then Kind = CShort(mRow.Item("Kind"))
        Mode = CShort(mRow.Item("Mode"))
        Dim GetOF As New ClTo_G.Cls_GetOtherField
        GetOF.CID = CID
        db_rs = GetOF.GetOtherField(cnn)
        GetRight.ID = CID
        ' Must run before theSave, which skips standard fields when CanWrite is false.
        GetRight.GetRight(cnn)

        ' theSave returns True only when it reaches its end, so after a successful save Table1
        ' gets no rows. After a rejected save the table is rebuilt from the values loaded before
        ' the save.
        If Page.IsPostBack Then
            If theSave(sFCN, mRow, db_rs) Then
                Exit Sub
            End If
        End If

        '改变控件的访问权限
        Dim pName As New ClToMod.Cls_ProName
        ' In a single-line If both statements after the colon are conditional, so Fcn and Dcn are
        ' set together or not at all.
        If (SorO Mod 10) = 1 Then pName.Fcn = sFCN : pName.Dcn = sTFN
        pName.reshName(Kind, CID, cnn, 0) '分物理盘符

        Dim tCell As System.Web.UI.WebControls.TableCell
        Dim tControl As System.Web.UI.Control
        Dim tRow As System.Web.UI.WebControls.TableRow
        Dim Rd As Int16
        Dim isWrited As Boolean
        ' Each field yields one row: a 25% label cell, then a 67% input cell whose control type is
        ' chosen by field name.
        For i = 0 To sFCN.Length - 1
            ' Rd defaults to 4 and reaches the client as the lang attribute of the input. isWrited
            ' marks rows built from the other-field table.
            Rd = 4 : isWrited = False
            tRow = New System.Web.UI.WebControls.TableRow

            tCell = New System.Web.UI.WebControls.TableCell
            With tCell
                .Width = New Unit("25%")
            End With
            tControl = New System.Web.UI.WebControls.Label
            With CType(tControl, System.Web.UI.WebControls.Label)
                ' Inputs get the ID "txt" plus the field name (set in intoCL), and theSave reads
                ' them back from Request.Form under that same name.
                .ID = "Lab" & sFCN(i)
                .Text = pName.GetTName(sFCN(i), 0)
            End With
            tCell.Controls.Add(tControl)
            tRow.Cells.Add(tCell)

            tCell = New System.Web.UI.WebControls.TableCell
            With tCell
                .Width = New Unit("67%")
            End With
            Select Case sFCN(i)
                Case "Author", "Tag", "GeogID", "ArchiveNo", "ZTC", "FLH", "FileNo", "GDBH", "Category_No", "StartDate", "EndDate"
                    tControl = intoCL(OfType:=1, tCl:=tCell, Fcn:=sFCN(i), Val:=mRow(sFCN(i)), Rd:=Rd)
                    ' Substring test on a fixed comma list; for example "FileNo" is found, so that
                    ' box is read-only, while "Author" is not found and stays editable.
                    If "ArchiveNo,FileNo,GDBH,Category_No,StartDate,EndDate".IndexOf(sFCN(i)) > -1 Then
                        SetReadOnly(tControl)
                    End If

                    ' Client helpers are attached only for Kind 0; other kinds get plain text
                    ' boxes.
                    If Kind = 0 Then
                        With CType(tControl, TextBox)
                            Select Case CStr(sFCN(i))
                                Case "Author"
                                    .ToolTip = "双击在责任者列表中选择"

                                    .Attributes.Add("onDblClick", "JavaScript:onAuthorNo()")
                                Case "Tag"
                                    .ToolTip = "双击自动编制文号"
                                    .Attributes.Add("onDblClick", "JavaScript:onFileAutoNo()")
                                Case "ZTC", "FLH"
                                    .Style("Width") = "85%"
                                    Dim btnC As New System.Web.UI.HtmlControls.HtmlInputButton("button")
                                    With btnC
                                        .Value = "自动"
                                        ' IIf picks the client function by field, so the ZTC row
                                        ' calls GetZtc() and the FLH row calls GetFlh().
                                        .Attributes.Add("onclick", IIf(sFCN(i) = "ZTC", "GetZtc()", "GetFlh()"))
                                        .Attributes("lang") = Rd
                                    End With
                                    tCell.Controls.Add(btnC)
                                Case "GeogID"
                                    .Style("Width") = "90%"
                                    Dim Anchor1 As New System.Web.UI.HtmlControls.HtmlAnchor
                                    ' Opens the map page with the current txtGeogID value, first
                                    ' through dialogArguments (when shown as a dialog) and falling
                                    ' back to window.open.
                                    Anchor1.Attributes.Add("onclick", "javascript:try{dialogArguments.open('../GeogMap/ShowMap.aspx?GeogId=' + txtGeogID.value)}catch (e){window.open('../GeogMap/ShowMap.aspx?GeogId=' + txtGeogID.value)}")
                                    Anchor1.Attributes.Add("style", "cursor:hand;color:DarkSlateGray;padding-left:4px;")
                                    Anchor1.Attributes.Add("onmouseover", "this.style.color='red'")
                                    Anchor1.Attributes.Add("onmouseout", "this.style.color='DarkSlateGray'")
                                    Anchor1.InnerText = "地图"
                                    tCell.Controls.Add(Anchor1)
                            End Select
                        End With
                    End If
                Case "Subject", "Description"
                    tControl = intoCL(OfType:=5, tCl:=tCell, Fcn:=sFCN(i), Val:=mRow(sFCN(i)), Rd:=Rd)
                Case "Emergency", "Mj", "BGQX", "QZH", "Rela", "State"
                    ' QZH is editable (Rd 0) for every Mode except 50 and 51; for example Mode 50
                    ' keeps Rd 4, while Mode 10 sets it to 0.
                    If sFCN(i) = "QZH" And (Mode < 50 Or Mode > 51) Then
                        Rd = 0 '其它打开模式，允许修改全宗号
                    End If
                    If sFCN(i) = "Emergency" And (Kind = 3 Or Kind = 4) Then
                        tControl = intoCL(OfType:=1, tCl:=tCell, Fcn:=sFCN(i), Val:=mRow(sFCN(i)), Rd:=Rd)
                    Else
                        ' With no SubItems, intoCL returns an empty DropDownList; GetDropDownList
                        ' fills it and selects the stored value, so DBNull is passed here.
                        tControl = intoCL(OfType:=6, tCl:=tCell, Fcn:=sFCN(i), Val:=DBNull.Value, Rd:=Rd)
                        GetDropDownList(tControl, sFCN(i), mRow(sFCN(i)))
                    End If
                Case "Pages", "Quantity"
                    tControl = intoCL(OfType:=2, tCl:=tCell, Fcn:=sFCN(i), Val:=mRow(sFCN(i)), Rd:=Rd)
                Case "Tier_Sequence"
                    tControl = intoCL(OfType:=2, tCl:=tCell, Fcn:=sFCN(i), Val:=mRow(sFCN(i)), Rd:=Rd)
                    If sFCN(i) = "Tier_Sequence" Then
                        SetReadOnly(tControl)
                    End If
                Case "FileDate"
                    tControl = intoCL(OfType:=3, tCl:=tCell, Fcn:=sFCN(i), Val:=mRow(sFCN(i)), Rd:=Rd)
                Case "QNum"
                    ' Shows Quantity minus Pages, treating nulls as 0; for example Quantity 10 and
                    ' Pages 3 show 7. It always uses Rd 0.
                    tControl = intoCL(OfType:=2, tCl:=tCell, Fcn:=sFCN(i), Val:=IIf(IsDBNull(mRow("Quantity")), 0, mRow("Quantity")) - IIf(IsDBNull(mRow("Pages")), 0, mRow("Pages")), Rd:=0)
                Case "QMax"
                    ' GetMbMaxMin(0) gives the upper limit and GetMbMaxMin(1) the lower one.
                    tControl = intoCL(OfType:=2, tCl:=tCell, Fcn:=sFCN(i), Val:=GetMbMaxMin(0), Rd:=Rd)
                Case "QMin"
                    tControl = intoCL(OfType:=2, tCl:=tCell, Fcn:=sFCN(i), Val:=GetMbMaxMin(1), Rd:=Rd)
                Case Else
                    '无配置文件且在打开模式为"查看立件属性"时，不设置该属性项的显示权限，
                    '直接撤消该行记录，即隐藏该行，同样效果只是打开速度将加快
                    If sType = "1" Then
                        tRow.Controls.Clear() : GoTo Loop0
                    End If
                    Dim FltN() As DataRow = db_rs.Select("Name='" & sFCN(i) & "'")
                    If FltN.Length > 0 Then
                        ' otright above 1000 has 16384 subtracted; for example 16388 gives Rd 4,
                        ' while 3 stays 3.
                        Rd = IIf(FltN(0).Item("otright") > 1000, FltN(0).Item("otright") - 16384, FltN(0).Item("otright"))
                        ' Control type, current value and choice list all come from the matching
                        ' other-field row.
                        tControl = intoCL(OfType:=FltN(0).Item("OfType"), tCl:=tCell, Fcn:=sFCN(i), Val:=FltN(0).Item("Value"), Rd:=Rd, SubItems:=FltN(0).Item("SubItems"))
                        isWrited = True
                    Else
                        tRow.Controls.Clear() : GoTo Loop0
                    End If
            End Select

Loop0:
            ' Mode "2" keeps only rows built from the other-field table and drops the hard-coded
            ' ones.
            If sType = "2" And Not isWrited Then tRow.Controls.Clear()
            ' The label cell is already in the row, so a row with controls gets its input cell
            ' appended here and is added to the table.
            If tRow.Controls.Count > 0 Then
                tRow.Cells.Add(tCell)
                Me.Table1.Rows.Add(tRow)
            End If
        Next i
    End Sub
#End Region

    ''' <summary>
    ''' Returns 0 when the helper gives no table or no rows. Otherwise iType 0 reads maxquantity and
    ''' any other value reads minquantity.
    ''' </summary>
    Private Function GetMbMaxMin(ByVal iType As Byte) As Int16
        Dim GetQM As New ClTo_G.Cls_GetGoodsMaxMin
        GetQM.CID = CID
        Dim db_rs As DataTable = GetQM.GetGoodsMaxMin(cnn)
        If Not db_rs Is Nothing AndAlso db_rs.Rows.Count > 0 Then
            If iType = 0 Then GetMbMaxMin = db_rs.Rows(0).Item("maxquantity") Else GetMbMaxMin = db_rs.Rows(0).Item("minquantity")
        End If
    End Function

#Region "移加控件处理及在CELL中加入相应的控件"
    ''' <summary>
    ''' Creates the input for OfType 0 to 8, names it "txt" plus the field, disables its view state,
    ''' stores Rd in lang and places it in the cell. An OfType outside that range leaves Txt0 as
    ''' Nothing, so setting its ID fails.
    ''' </summary>
    Private Function intoCL(ByVal OfType As Byte, ByVal tCl As System.Web.UI.WebControls.TableCell, ByVal Fcn As String, ByVal Val As Object, ByVal Rd As Int16, Optional ByVal SubItems As String = Nothing) As System.Web.UI.Control
        Dim Txt0 As System.Web.UI.Control = Nothing
        Select Case OfType
            Case 0
                Dim N As New Label
                Dim T As New System.Web.UI.WebControls.TextBox
                N.Text = "￥"
                tCl.Controls.Add(N)
                ' Non-numeric values show as 0 after the currency label.
                T.Text = IIf(IsNumeric(Val), Val, 0)
                Txt0 = T
            Case 1
                Dim T As New System.Web.UI.WebControls.TextBox
                T.Style.Add("width", "100%")
                T.Text = IIf(IsDBNull(Val), "", Val)
                Txt0 = T
            Case 2
                Dim T As New System.Web.UI.WebControls.TextBox
                If IsNumeric(Val) Then T.Text = Val
                Txt0 = T
            Case 3
                Dim T As New System.Web.UI.WebControls.TextBox
                T.Attributes.Add("name", "textDate")
                T.Style.Add("width", "100%")
                If IsDate(Val) Then T.Text = CDate(Val).ToShortDateString
                T.EnableViewState = False
                Txt0 = T
                ' The ID is set before building the script because ClientID feeds the jQuery
                ' selector. The registration key includes ClientID, so each date field registers
                ' its own datepicker startup script.
                T.ID = "txt" & Fcn
                Dim sb As New System.Text.StringBuilder
                sb.AppendLine("<script type=""text/javascript"">")
                sb.AppendLine("$(function() {")
                sb.AppendLine("$('#" & T.ClientID & "').datepicker();")
                sb.AppendLine("});")
                sb.AppendLine("</script>")
                ClientScript.RegisterStartupScript(ClientScript.GetType(), "myscript" & T.ClientID, sb.ToString)
                T.ToolTip = "1901-1-1~2099-12-31"
                ' The tooltip states the accepted range; the client function TestIsDate2 runs when
                ' the box loses focus.
                T.Attributes.Add("onblur", "TestIsDate2(this)")
                T.Attributes.Add("onfocus", "window.setTimeout('setIframeHeight()',1000)")
            Case 4
                Dim T As New System.Web.UI.WebControls.TextBox
                T.Style.Add("width", "25%")
                If IsDate(Val) Then T.Text = CDate(Val).ToLongTimeString
                Txt0 = T
            Case 5
                Dim T As New System.Web.UI.WebControls.TextBox
                T.Style.Add("width", "100%")
                T.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
                T.Text = IIf(IsDBNull(Val), "", Val)
                Txt0 = T
            Case 6
                Dim T As New System.Web.UI.WebControls.DropDownList
                Txt0 = T
                ' SubItems is a comma list of choices; when it is Nothing the list stays empty for
                ' GetDropDownList to fill.
                If Not SubItems Is Nothing Then
                    Dim sSub() As String = SubItems.ToString.Split(",")
                    If IsDBNull(Val) Then Val = ""
                    Dim i As Int16
                    With T
                        For i = 0 To sSub.Length - 1
                            .Items.Add(sSub(i))
                            ' After the loop i equals sSub.Length, the index of the blank item
                            ' added next. For example, with "A,B,C" and Val "X" nothing matches,
                            ' SelectedValue reports "A", so index 3 (the blank) is selected. With
                            ' Val "B" index 1 stays selected.
                            If Val = sSub(i) Then .SelectedIndex = i
                        Next i
                        .Items.Add("")
                        If Val <> .SelectedValue Then .SelectedIndex = i
                    End With
                End If
            Case 7
                Dim T As New System.Web.UI.HtmlControls.HtmlInputCheckBox
                ' Checked only for the value "1"; theSave turns a posted "on" back into 1.
                If Not IsDBNull(Val) AndAlso Val = "1" Then T.Checked = True
                Txt0 = T
            Case 8
                Dim TB As New System.Web.UI.WebControls.TextBox
                TB.Style.Add("width", "80%")
                TB.Text = Val
                Txt0 = TB

                Dim btnC As New System.Web.UI.HtmlControls.HtmlInputButton("button")
                With btnC
                    .Value = "多选…"
                    ' The button passes the text box and the same choice list to the client
                    ' function ShowWbxz.
                    .Attributes.Add("onclick", "ShowWbxz(txt" & Fcn & ",'" & SubItems & "');")
                    .Attributes.Add("lang", Rd)
                End With
                tCl.Controls.Add(btnC)
        End Select
        ' HtmlInputCheckBox is not a WebControl, so it needs its own cast to set the same three
        ' properties.
        If OfType = 7 Then
            With CType(Txt0, System.Web.UI.HtmlControls.HtmlInputCheckBox)
                .ID = "txt" & Fcn
                .EnableViewState = False
                .Attributes("lang") = Rd
            End With
        Else
            With CType(Txt0, System.Web.UI.WebControls.WebControl)
                .ID = "txt" & Fcn
                .EnableViewState = False
                .Attributes("lang") = Rd
            End With
        End If
        ' OfType 0 appends after its currency label; every other input goes first in the cell,
        ' ahead of any button added before it here (OfType 8) or after it in Page_Load.
        If OfType = 0 Then tCl.Controls.Add(Txt0) Else tCl.Controls.AddAt(0, Txt0)
        Return Txt0
    End Function

#End Region

    '生成下拉列表，填充数据
    Private Sub GetDropDownList(ByVal tdl As System.Web.UI.WebControls.DropDownList, ByVal Fcn As String, ByVal Val As Object)
        ' Fills an empty list for one field name and selects the stored value. Each branch builds
        ' its items from a helper table and compares the stored value with either the item text or
        ' the ID column.
        Dim i As Int16
        Dim db_rss As DataTable
        Dim TStr As String
        Select Case Fcn

            Case "BGQX"

                ' Null stores compare as 0; items show bgqx and carry ID as value, and the item
                ' whose ID equals the stored value is selected.
                TStr = IIf(IsDBNull(Val), 0, Val)

                Dim GetBGQX As New ClTo_G.Cls_GetBGQX
                db_rss = GetBGQX.GetBGQX(cnn)
                For i = 0 To db_rss.Rows.Count - 1
                    tdl.Items.Add(db_rss.Rows(i).Item("bgqx"))
                    Dim j As Int16 = tdl.Items.Count - 1

                    tdl.Items(j).Value = db_rss.Rows(i).Item("ID")
                    If TStr = db_rss.Rows(i).Item("ID") Then tdl.SelectedIndex = j ' 定位所选项
                Next i

            Case "QZH"

                TStr = IIf(IsDBNull(Val), "", Val)

                Dim GetF As New ClTo_G.Cls_GetQZH
                db_rss = GetF.GetQZH(cnn)
                For i = 0 To db_rss.Rows.Count - 1
                    ' Item text is "QZH-QZName", so the stored value must equal that whole text to
                    ' match.
                    tdl.Items.Add(db_rss.Rows(i).Item("QZH") & "-" & db_rss.Rows(i).Item("QZName"))
                    Dim j As Int16 = tdl.Items.Count - 1
                    If TStr = tdl.Items(j).Text Then tdl.SelectedIndex = j ' 定位所选项
                Next i
                '---------------解决用户修改立卷表全宗号而导致数据质量问题-------------------
                If Not tdl.SelectedItem Is Nothing Then  '若用户单位修改全宗号
                    ' When nothing matched, the list reports its first item. The stored text then
                    ' differs, so it is appended with the same text as value and selected, letting
                    ' a value missing from the list survive a save. An empty list skips this step.
                    If TStr <> tdl.SelectedItem.Text Then
                        tdl.Items.Add(TStr)
                        Dim j As Int16 = tdl.Items.Count - 1
                        tdl.SelectedIndex = j
                        tdl.Items(j).Value = tdl.SelectedItem.Text
                    End If
                End If
                '--------------------------------------------------------------------------------
                If TStr <> "" Then tdl.Items.Add("") ' 加入空白项

            Case "Mj"

                ' A null store falls back to the default name. Matching uses the Name text while
                ' the item value is MjID, which theSave writes into MjID.
                TStr = IIf(IsDBNull(Val), "平件", Val)

                Dim Getmj As New ClTo_G.Cls_GetMj
                db_rss = Getmj.GetMj(cnn)
                For i = 0 To db_rss.Rows.Count - 1
                    tdl.Items.Add(db_rss.Rows(i).Item("Name"))
                    Dim j As Int16 = tdl.Items.Count - 1

                    tdl.Items(j).Value = db_rss.Rows(i).Item("MjID")
                    If TStr = db_rss.Rows(i).Item("Name") Then tdl.SelectedIndex = j ' 定位所选项
                Next i

            Case "State"

                TStr = IIf(IsDBNull(Val), 0, Val)

                Dim GetF As New ClTo_G.Cls_GetState
                db_rss = GetF.GetState(cnn)
                For i = 0 To db_rss.Rows.Count - 1
                    tdl.Items.Add(db_rss.Rows(i).Item("StateName"))

                    tdl.Items(tdl.Items.Count - 1).Value = db_rss.Rows(i).Item("ID")
                    Dim j As Int16 = tdl.Items.Count - 1
                    tdl.Items(j).Value = db_rss.Rows(i).Item("ID")
                    If TStr = db_rss.Rows(i).Item("ID") Then tdl.SelectedIndex = j ' 定位所选项
                Next i

            ' Rela is kept as text around '#' and '*'. The selected ID is the trimmed part between
            ' them; for example " | # 12 *" gives "12", and an empty middle becomes "0". A value
            ' without '#' keeps TStr as the whole stored text.
            Case "Rela"

                TStr = IIf(IsDBNull(Val), "", Val)
                Dim sRela As String
                If TStr = "" Then
                    sRela = " | # *"
                Else
                    sRela = TStr
                    If sRela.IndexOf("#"c) = -1 Then
                        sRela = " | # *"
                    Else
                        TStr = sRela.Split("#")(1).Split("*")(0).Trim
                        If TStr = "" Then TStr = 0
                    End If
                End If

                Dim Rela As New ClTo_G.Cls_GetRelaSele
                Rela.CID = CID
                db_rss = Rela.GetRelaSele(cnn)
                For i = 0 To db_rss.Rows.Count - 1
                    tdl.Items.Add(db_rss.Rows(i).Item("Subject"))
                    Dim j As Int16 = tdl.Items.Count - 1
                    tdl.Items(j).Value = db_rss.Rows(i).Item("ID")
                    If TStr = db_rss.Rows(i).Item("ID").ToString Then tdl.SelectedIndex = j ' 定位所选项
                Next i
                ' A blank item with empty value is added last. If the selected item's value
                ' differs from TStr, for example when no ID equals "0", the blank is selected.
                tdl.Items.Add("")
                Dim j2 As Int16 = tdl.Items.Count - 1
                tdl.Items(j2).Value = ""
                If TStr <> tdl.SelectedItem.Value Then tdl.SelectedIndex = j2 ' 定位所选项

            Case "Emergency"

                TStr = IIf(IsDBNull(Val), "", Val)

                ' Kind 1 offers two fixed choices; other kinds load them from the Emergency helper
                ' table.
                If Kind = 1 Then
                    tdl.Items.Add("男")
                    tdl.Items.Add("女")
                Else
                    Dim Emer As New ClTo_G.Cls_GetEmergency
                    db_rss = Emer.GetEmergency(cnn)
                    For i = 0 To db_rss.Rows.Count - 1
                        tdl.Items.Add(db_rss.Rows(i).Item("Emergency"))
                    Next i
                End If
                For i = 0 To tdl.Items.Count - 1
                    If tdl.Items(i).Text = TStr Then tdl.SelectedIndex = i ' 定位所选项
                Next i
                ' If no item text equals the stored value, the stored value is appended and
                ' selected; otherwise a blank choice is appended.
                If tdl.SelectedItem.Text <> TStr Then tdl.Items.Add(TStr) : tdl.SelectedIndex = tdl.Items.Count - 1 Else tdl.Items.Add("")
        End Select
    End Sub

    ''' <summary>
    ''' Starts from the catalog row, with defaults for nulls, and overwrites standard fields from
    ''' the form. Other-field values are written one by one inside the loop, then the catalog and
    ''' max/min limits are updated. It returns False on an empty Subject or a failed catalog update.
    ''' </summary>
    Private Function theSave(ByVal sFcn() As String, ByVal mRow As DataRow, ByVal Rsof As DataTable) As Boolean
        Dim i As Int16
        Dim IsUpdateCl As Boolean
        Dim rowOF() As DataRow
        Dim rS As String, rI As Int16
        Dim mUpdCa As New ClTo_U.Cls_UpdateCatalog
        Dim MaxMin As ClTo_U.Cls_UpdateGoodsMaxMin = Nothing
        Dim mUpdOFV As New ClTo_U.Cls_UpdateOtherFieldValue
        mUpdCa.CID = CID : mUpdOFV.CID = CID

        ' Prefilling means fields not posted are written back unchanged by UpdateCatalog.
        mUpdCa.Subject = mRow("Subject")
        mUpdCa.FileDate = IIf(IsDBNull(mRow("FileDate")), Now.ToShortDateString, mRow("FileDate"))
        mUpdCa.Tag = IIf(IsDBNull(mRow("Tag")), "", mRow("Tag"))
        mUpdCa.Author = IIf(IsDBNull(mRow("Author")), "", mRow("Author"))
        mUpdCa.MjID = IIf(IsDBNull(mRow("MjID")), 8, mRow("MjID"))
        mUpdCa.Emergency = IIf(IsDBNull(mRow("Emergency")), "", mRow("Emergency"))
        mUpdCa.Quantity = IIf(IsDBNull(mRow("Quantity")), 0, mRow("Quantity"))
        mUpdCa.Pages = IIf(IsDBNull(mRow("Pages")), 0, mRow("Pages"))
        mUpdCa.GeogID = IIf(IsDBNull(mRow("GeogID")), "", mRow("GeogID"))
        mUpdCa.QZH = IIf(IsDBNull(mRow("QZH")), "", mRow("QZH"))
        mUpdCa.ZTC = IIf(IsDBNull(mRow("ZTC")), "", mRow("ZTC"))
        mUpdCa.FLH = IIf(IsDBNull(mRow("FLH")), "", mRow("FLH"))
        mUpdCa.Description = IIf(IsDBNull(mRow("Description")), "", mRow("Description"))
        mUpdCa.BGQX = IIf(IsDBNull(mRow("BGQX")), 1, mRow("BGQX"))
        mUpdCa.Rela = IIf(IsDBNull(mRow("Rela")), " | # *", mRow("Rela"))
        mUpdCa.State = IIf(IsDBNull(mRow("State")), 0, mRow("State"))

        For i = 0 To sFcn.Length - 1
            ' Fields found in strWich for the current Kind are standard catalog fields; the others
            ' go through the other-field table.
            If ClToMod.Cls_ProName.strWich(Kind).IndexOf(sFcn(i)) > -1 Then
                ' 分析所有打开方式所定的属性项需要的更新的条件状态
                If Request.Form("txt" & sFcn(i)) Is Nothing Then Continue For
                ' Without write rights only the standard fields are skipped; other-field values
                ' are still written below.
                If Not GetRight.CanWrite Then Continue For ' 无写权限则不存标准属性项
                IsUpdateCl = True

                Select Case CStr(sFcn(i))
                    Case "Subject"
                        rS = Request.Form("txt" & sFcn(i))
                        ' Stops before the catalog update with a client alert. Other-field values
                        ' earlier in sFcn have already been written by then.
                        If rS.Length = 0 Then Response.Write("<Script>alert('主题不能为空')</Script>") : Exit Function
                        mUpdCa.Subject = rS
                    Case "FileDate"
                        rS = Request.Form("txt" & sFcn(i))
                        ' An empty or invalid date becomes today's date.
                        If rS = "" Or Not IsDate(rS) Then rS = Now.ToShortDateString
                        mUpdCa.FileDate = CDate(rS)
                    Case "Tag"
                        mUpdCa.Tag = Request.Form("txt" & sFcn(i))
                    Case "Author"
                        mUpdCa.Author = Request.Form("txt" & sFcn(i))
                    Case "Mj"
                        mUpdCa.MjID = Request.Form("txt" & sFcn(i))
                    Case "Emergency"
                        mUpdCa.Emergency = Request.Form("txt" & sFcn(i))
                    Case "Quantity"
                        ' Non-numeric input stores 0.
                        mUpdCa.Quantity = IIf(IsNumeric(Request.Form("txt" & sFcn(i))), Request.Form("txt" & sFcn(i)), 0)
                    Case "Pages"
                        mUpdCa.Pages = IIf(IsNumeric(Request.Form("txt" & sFcn(i))), Request.Form("txt" & sFcn(i)), 0)
                    Case "GeogID"
                        mUpdCa.GeogID = Request.Form("txt" & sFcn(i))
                    Case "QZH"
                        mUpdCa.QZH = Request.Form("txt" & sFcn(i))
                    Case "ZTC"
                        mUpdCa.ZTC = Request.Form("txt" & sFcn(i))
                    Case "FLH"
                        mUpdCa.FLH = Request.Form("txt" & sFcn(i))
                    Case "Description"
                        mUpdCa.Description = Request.Form("txt" & sFcn(i))
                    Case "BGQX"
                        mUpdCa.BGQX = Request.Form("txt" & sFcn(i))
                    Case "Rela"
                        ' Keeps the text before '#' and after the first '*' and puts the posted ID
                        ' between them. For example " | # 12 *" with "15" posted becomes " |
                        ' #15*".
                        rS = IIf(mUpdCa.Rela = "", " | # *", mUpdCa.Rela)
                        If rS.IndexOf("*"c) = -1 Then rS = rS & "*"
                        mUpdCa.Rela = rS.Split("#")(0) & "#" & Request.Form("txt" & sFcn(i)) & "*" & rS.Split("*")(1)
                    Case "QMax" ' 物品件数上限
                        ' Created only when QMax or QMin is posted, so UpdateGoodsMaxMin runs only
                        ' then.
                        If MaxMin Is Nothing Then
                            MaxMin = New ClTo_U.Cls_UpdateGoodsMaxMin
                            MaxMin.CID = CID
                        End If
                        MaxMin.MaxQuantity = Request.Form("txt" & sFcn(i))
                    Case "QMin" ' 物品件数下限
                        If MaxMin Is Nothing Then
                            MaxMin = New ClTo_U.Cls_UpdateGoodsMaxMin
                            MaxMin.CID = CID
                        End If
                        MaxMin.MinQuantity = Request.Form("txt" & sFcn(i))
                End Select
            Else
                rowOF = db_rs.Select("Name='" & sFcn(i) & "'")
                If rowOF.Length > 0 Then
                    ' otright above 16384 has 16384 subtracted; since (rI And -1) equals rI, only
                    ' a result of 0 skips the field.
                    rI = IIf(rowOF(0).Item("otright") > 16384, rowOF(0).Item("otright") - 16384, rowOF(0).Item("otright")) : If (rI And -1) = 0 Then Continue For ' 隐藏则取消

                    mUpdOFV.Sequence = rowOF(0).Item("Sequence") ' 有此属性项，填入鍵值
                    rS = Request.Form("txt" & sFcn(i))
                    Select Case rowOF(0).Item("OfType").ToString
                        ' Time fields store the long time string or empty text. Checkboxes store 1
                        ' when the browser posts "on", and empty text when unchecked and therefore
                        ' not posted.
                        Case 4
                            If IsDate(rS) Then
                                rS = CDate(rS).ToLongTimeString
                            Else
                                rS = ""
                            End If
                        Case 7
                            rS = IIf(rS = "on", 1, "")
                    End Select
                    mUpdOFV.Value = rS
                    mUpdOFV.UpdateOtherFieldValue(cnn) ' 更新
                End If
            End If
        Next i

        ' The catalog is updated only if at least one standard field passed the checks. Any
        ' exception from either update alerts the user and returns False.
        If IsUpdateCl Then
            Try
                mUpdCa.UpdateCatalog(cnn)
                If Not MaxMin Is Nothing Then
                    MaxMin.UpdateGoodsMaxMin(cnn)
                End If
            Catch ex As Exception
                Response.Write("<Script>alert('标准属性项输入有错,或不能赋空值,或类型不配,请检查!')</Script>")
                Exit Function
            End Try
        End If
        theSave = True
        ' Success is signalled by incrementing the parent window's isClose counter.
        Response.Write("<Script>window.parent.isClose++</Script>")

    End Function

    ''' <summary>
    ''' Looks up a code from the given text through ZTCby. It returns ZTC when ZTCby reports a
    ''' nonzero result, otherwise empty text, and closes the connection afterwards.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Gztc(ByVal temp As String) As String
        Dim ztc As New ClTo_Z.Cls_ZTCby
        ztc.Temp = temp
        If ztc.ZTCby(clPub.cnQuatatix) <> 0 Then
            Gztc = ztc.ZTC
        Else
            Gztc = ""
        End If
        clPub.cnQuatatix.Close()
    End Function

    ''' <summary>
    ''' Same lookup as Gztc but returns the FLH value from the result.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Gflh(ByVal temp As String) As String
        Dim ztc As New ClTo_Z.Cls_ZTCby
        ztc.Temp = temp
        If ztc.ZTCby(clPub.cnQuatatix) <> 0 Then
            Gflh = ztc.FLH
        Else
            Gflh = ""
        End If
        clPub.cnQuatatix.Close()
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function dltag(ByVal CID As Long, ByVal Tag As String) As Boolean
        If ClsPub.DolikeTag Then
            cnn = clPub.cnQuatatix

            '取目录中的主题内容
            clPub.Gca.CID = CID
            Dim Rsc As DataTable = clPub.Gca.GetCatalog(cnn)

            Dim uniN As New ClTo_U.Cls_UniqueName
            uniN.PID = Rsc.Rows(0).Item("PID")
            uniN.CID = CID : uniN.Suffix = "Tag"
            uniN.Subject = Tag
            uniN.UniqueName(cnn)
            cnn.Close()
            Return Not uniN.Subject = Tag
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Closes the connection opened in Page_Load, whether or not the save path exited early.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Unload
        If cnn IsNot Nothing Then cnn.Close()
    End Sub
End Class
