Imports Ajax

Partial Class Property_Card_TZH
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Item id read from the ItemID query string in Page_Load. It is handed to every helper object
    ''' and is also written into the client script for the Subject label.
    ''' </summary>
    Protected CID As Long '文件ID
    Dim clPub As New ClsPub
    Dim pdI As New ZaltaTro.ClTo_P.Cls_PropDispInfo '属性显示信息类
    ''' <summary>
    ''' Stays at its default of 0 unless the catalog row's Suffix starts with a dot. It picks the
    ''' standard field list in theSave, turns on the double-click and auto-fill helpers when it is
    ''' 0, and decides the Emergency options.
    ''' </summary>
    Dim Kind As Short '案卷类别  ；0表示人事档案；1表示人员考勤表；2 表示人员考核表或业绩表；3表示已经过推案流程的所有其它人员档案
    ''' <summary>
    ''' Read from the catalog row. Only the QZH branch uses it: values outside 50..51 make QZH
    ''' writable.
    ''' </summary>
    Dim Mode As Short '案卷的制作方式
    Dim GetOF As ZaltaTro.ClTo_G.Cls_GetOtherField
    Dim Grt As New ZaltaTro.ClTo_G.Cls_GetRight
    ''' <summary>
    ''' First holds the display-info table, then is replaced by the other-field table. Both the Case
    ''' Else branch of Page_Load and theSave look up rows in it by Name.
    ''' </summary>
    Dim db_rs As DataTable

    ''' <summary>
    ''' Set from clPub.cnQuatatix in Page_Load and in dltag, and closed in Page_Unload if it was
    ''' ever assigned.
    ''' </summary>
    Dim cnn As SqlClient.SqlConnection
    ''' <summary>
    ''' Sets an absolute expiry one second in the past and Expires to 0, then adds no-cache headers,
    ''' so browsers ask the server again instead of reusing a cached card.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True

        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    ''' <summary>
    ''' Locks a value box and recolours it, so a user can see the field is not editable. It is
    ''' applied to ArchiveNo, sPath and Tier_Sequence.
    ''' </summary>
    Private Sub SetReadOnly(ByVal tNc As System.Web.UI.WebControls.TextBox)
        tNc.ReadOnly = True

        tNc.ForeColor = System.Drawing.Color.DarkOliveGreen
    End Sub
    ''' <summary>
    ''' Steps run in a fixed order: display info, catalog row, other-field values and rights are all
    ''' loaded before any save. On a postback a successful save ends the request, so the form is
    ''' only rebuilt on a first load or after a failed save.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cnn = clPub.cnQuatatix

        Ajax.Utility.RegisterTypeForAjax(GetType(Property_Card_TZH))

        CID = Request.QueryString("ItemID") '获取ID值

        '============预显示卷脊项================
        pdI.CID = CID '赋值属性的CID号
        pdI.Operation = "GetDisp"
        db_rs = pdI.PropDispInfo(cnn) '获取结果数据集
        '获取卷脊项名称
        Dim sFcn As String() = db_rs.Rows(0)("FieldName").ToString.Split(",")
        Dim sDcn As String() = db_rs.Rows(0)("DispName").ToString.Split(",")
        Dim SorO As Short = db_rs.Rows(0)("SorO")
        '=====================================
        Dim rowCata As DataRow = Nothing
        clPub.Gca.CID = CID
        rowCata = clPub.Gca.GetCatalog(cnn).Rows(0) '获取案卷数据行
        ' IndexOf returning 0 means the suffix begins with "."; any other suffix leaves Kind at 0.
        If (rowCata.Item("Suffix").ToString.IndexOf("."c) = 0) Then '如果是正式案卷
            Kind = rowCata.Item("Kind")
        End If
        Mode = rowCata.Item("Mode") '获取制作方式

        GetOF = New ZaltaTro.ClTo_G.Cls_GetOtherField
        GetOF.CID = CID
        ' The other-field rows supply Name, OfType, otright, Value, SubItems and Sequence. Both
        ' the rendering loop below and theSave read these columns.
        db_rs = GetOF.GetOtherField(cnn)
        '查询权限
        Grt.ID = CID
        Grt.GetRight(cnn)

        ' theSave runs before the table is built. Returning True exits without rendering; False
        ' (empty subject or failed update) falls through and redraws the form from the stored
        ' values.
        If Page.IsPostBack Then '如果有提交
            If theSave(sFcn, rowCata, db_rs) Then '执行保存
                Exit Sub
            End If
        End If
        '===============================================================================
        Dim Cla As New ZaltaTro.ClToMod.Cls_ProName
        ' The custom field and display name arrays reach Cla only when SorO is 1. GetTName below
        ' then supplies each row's label text.
        If SorO = 1 Then
            Cla.Fcn = sFcn
            Cla.Dcn = sDcn
        End If
        Cla.reshName(Kind, CID, cnn, 0)

        Dim tTr As System.Web.UI.WebControls.TableRow
        Dim tCt As System.Web.UI.WebControls.TableCell
        Dim tCl As System.Web.UI.Control

        Dim i As Short
        For i = 0 To sFcn.Length - 1 '遍历所有属性
            ' This value is written into each control's lang attribute. Only QZH (set to 0) and
            ' extra fields (set from otright) change it; QNum passes a literal 0 instead.
            Dim rdOnly As Short = 4 '获取只读信息
            tTr = New System.Web.UI.WebControls.TableRow
            '创建一个字段所需的单元
            tCt = New System.Web.UI.WebControls.TableCell
            tCt.Width = New System.Web.UI.WebControls.Unit("25%")

            ' Labels get the ID "Lab" plus the field name, while value controls get "txt" plus the
            ' field name. theSave reads that "txt" key back from Request.Form.
            tCl = New System.Web.UI.WebControls.Label '添加属性名称
            With DirectCast(tCl, System.Web.UI.WebControls.Label)
                .ID = "Lab" & sFcn(i)
                .Text = Cla.GetTName(sFcn(i), 0)
            End With
            tCt.Controls.Add(tCl)
            tTr.Cells.Add(tCt)
            '=================再创建属性值单元===============
            tCt = New System.Web.UI.WebControls.TableCell
            tCt.Width = New System.Web.UI.WebControls.Unit("67%")
            ' The field name picks the control type code passed to intoCL: 1 text, 2 number, 3
            ' date, 5 multi-line, 6 drop-down.
            Select Case sFcn(i)
                Case "Author", "Tag", "GeogID", "ArchiveNo", "ZTC", "FLH" '作者责任者-----案卷题名12----案卷地址相对存储地址

                    ' The GeogID label opens the map page for the current txtGeogID value. It
                    ' tries dialogArguments.open first and falls back to window.open when that
                    ' throws.
                    If sFcn(i) = "GeogID" Then
                        DirectCast(tCl, System.Web.UI.WebControls.Label).Attributes.Add("onclick", "javascript:try{dialogArguments.open('../GeogMap/ShowMap.aspx?GeogId=' + txtGeogID.value)}catch (e){window.open('../GeogMap/ShowMap.aspx?GeogId=' + txtGeogID.value)}")
                        DirectCast(tCl, System.Web.UI.WebControls.Label).Style.Add("CURSOR", "hand")
                        DirectCast(tCl, System.Web.UI.WebControls.Label).ToolTip = "点击打开存放位置地图"
                        DirectCast(tCl, System.Web.UI.WebControls.Label).Style.Add("background-color", "Yellow")
                    End If
                    ' tCl now points to the value text box, not the label, so the casts that
                    ' follow act on the input.
                    tCl = intoCL(1, tCt, sFcn(i), rowCata.Item(sFcn(i)), rdOnly)
                    If sFcn(i) = "ArchiveNo" Then '如果是档号
                        SetReadOnly(DirectCast(tCl, System.Web.UI.WebControls.TextBox))
                    End If
                    If Kind = 0 Then
                        With DirectCast(tCl, System.Web.UI.WebControls.TextBox)
                            Select Case sFcn(i)
                                Case "Author"
                                    .ToolTip = "双击在责任者列表中选择"
                                    .Attributes.Add("onDblClick", "JavaScript:onAuthorNo()")
                                Case "Tag"
                                    .ToolTip = "双击自动编制文号"
                                    .Attributes.Add("onDblClick", "JavaScript:onFileAutoNo()")
                                Case "ZTC", "FLH"
                                    ' The box shrinks to 85% to leave room in the same cell for
                                    ' the "auto" button. That button calls GetZtc or GetFlh
                                    ' depending on the field.
                                    .Style("Width") = "85%"
                                    Dim t As System.Web.UI.HtmlControls.HtmlInputButton
                                    t = New System.Web.UI.HtmlControls.HtmlInputButton("button")
                                    t.Value = "自动"
                                    t.Attributes.Add("onclick", CType(IIf(sFcn(i) = "ZTC", "GetZtc()", "GetFlh()"), String))
                                    t.Attributes("lang") = rdOnly
                                    tCt.Controls.Add(t)
                            End Select
                        End With
                    End If
                Case "Subject", "Description", "sPath"  '题名事由、相对地址
                    ' At this point tCl is still the label created above. For lead users of the
                    ' type, the Subject label therefore gets the click handler that receives CID
                    ' and Kind.
                    If sFcn(i) = "Subject" And Grt.isLeiXinManger Then
                        With DirectCast(tCl, System.Web.UI.WebControls.Label)
                            .Style.Add("CURSOR", "hand")
                            .Style.Add("background-color", "Yellow")
                            .ToolTip = "点击修改属性名称"
                            .Attributes.Add("onclick", "javascript:window.fProName(" & CID & "," & Kind & ")")
                        End With
                    End If
                    ' sPath is not taken from the catalog row: it comes from Cls_GetAllPath and is
                    ' shown as read-only multi-line text.
                    If sFcn(i) = "sPath" Then '相对地址
                        Dim sPath As New ZaltaTro.ClTo_G.Cls_GetAllPath
                        sPath.CID = CID
                        tCl = intoCL(5, tCt, sFcn(i), sPath.GetAllPath(cnn), rdOnly)
                        SetReadOnly(DirectCast(tCl, System.Web.UI.WebControls.TextBox))
                        DirectCast(tCl, System.Web.UI.WebControls.TextBox).Style.Add("OVERFLOW", "hidden")
                    Else
                        tCl = intoCL(5, tCt, sFcn(i), rowCata.Item(sFcn(i)), rdOnly)
                    End If
                Case "Emergency", "Mj", "BGQX", "QZH", "Rela", "State" '密级、文件部分
                    ' With Mode 50 or 51 QZH keeps rdOnly 4; any other Mode, for example 10, sets
                    ' it to 0.
                    If sFcn(i) = "QZH" And (Mode < 50 Or Mode > 51) Then
                        rdOnly = 0 '可以写入
                    End If
                    ' For Kind 3 or 4 Emergency is free text. Every other case gets an empty
                    ' drop-down (no SubItems passed), which GetDropDownList then fills from lookup
                    ' tables.
                    If sFcn(i) = "Emergency" And (Kind = 3 Or Kind = 4) Then
                        tCl = intoCL(1, tCt, sFcn(i), rowCata.Item(sFcn(i)), rdOnly)
                    Else
                        tCl = intoCL(6, tCt, sFcn(i), DBNull.Value, rdOnly)
                        GetDropDownList(DirectCast(tCl, System.Web.UI.WebControls.DropDownList), sFcn(i), rowCata.Item(sFcn(i)))
                    End If

                Case "Pages", "Quantity", "Tier_Sequence"
                    tCl = intoCL(2, tCt, sFcn(i), rowCata.Item(sFcn(i)), rdOnly)
                    If sFcn(i) = "Tier_Sequence" Then
                        SetReadOnly(DirectCast(tCl, System.Web.UI.WebControls.TextBox))
                    End If
                Case "FileDate", "StartDate", "EndDate" '日期部分
                    tCl = intoCL(3, tCt, sFcn(i), rowCata.Item(sFcn(i)), rdOnly)
                Case "QNum"
                    ' Shows Quantity minus Pages with nulls counted as 0; for example, Quantity 10
                    ' and Pages 3 shows 7. theSave has no case for QNum.
                    tCl = intoCL(2, tCt, sFcn(i), IIf(IsDBNull(rowCata.Item("Quantity")), 0, rowCata.Item("Quantity")) - IIf(IsDBNull(rowCata.Item("Pages")), 0, rowCata.Item("Pages")), 0)
                Case "QMax"
                    tCl = intoCL(2, tCt, sFcn(i), GetMbMaxMin(0), rdOnly)
                Case "QMin"
                    tCl = intoCL(2, tCt, sFcn(i), GetMbMaxMin(1), rdOnly)
                Case Else
                    ' Extra fields are matched by Name. An otright above 1000 has &H4000 (16384)
                    ' subtracted, so 16385 becomes 1 and 5 stays 5.
                    Dim rows As DataRow() = db_rs.Select("Name='" & sFcn(i) & "'")
                    If rows.Length > 0 Then
                        rdOnly = IIf(rows(0)("otright") > 1000, rows(0)("otright") - &H4000, rows(0)("otright"))
                        tCl = intoCL(rows(0)("OfType"), tCt, sFcn(i), rows(0)("Value"), rdOnly, rows(0)("SubItems"))
                    Else '这些都多余的属性
                        ' Clearing the row removes the label cell, so the Count check below skips
                        ' a field that has no definition.
                        tTr.Controls.Clear() '那么就不添加字段
                    End If
            End Select
            If tTr.Controls.Count > 0 Then
                tTr.Cells.Add(tCt)
                Table1.Rows.Add(tTr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns maxquantity for iType 0 and minquantity otherwise, from the first row. With no table
    ''' or no rows the function ends without Return, so it yields 0, the default for Short.
    ''' </summary>
    Private Function GetMbMaxMin(ByVal iType As Byte) As Short
        Dim db_rs As DataTable
        Dim rs As New ZaltaTro.ClTo_G.Cls_GetGoodsMaxMin
        rs.CID = CID
        db_rs = rs.GetGoodsMaxMin(cnn)
        If Not db_rs Is Nothing AndAlso db_rs.Rows.Count > 0 Then
            If iType = 0 Then
                Return db_rs.Rows(0)("maxquantity")
            Else
                Return db_rs.Rows(0)("minquantity")
            End If
        End If
    End Function
    ''' <summary>
    ''' 根据类型决定字段加入的内容 
    ''' OfType ：为控件的类型；tCl ：单元格；Fcn ：字段名称；iR：权限设置
    ''' </summary>
    ''' <param name="OfType">字段类型</param>
    ''' <param name="tCl">单元格</param>
    ''' <param name="Fcn">字段名称</param>
    ''' <param name="Val">字段值</param>
    ''' <param name="Rd">权限值</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function intoCL(ByVal OfType As Byte, ByVal tCl As System.Web.UI.WebControls.TableCell, ByVal Fcn As String, ByVal Val As Object, ByVal Rd As Short, Optional ByVal SubItems As String = Nothing) As System.Web.UI.Control
        ' Builds the value control for one field type, puts it in the cell, and gives it the "txt"
        ' ID and the lang permission value.
        Dim rtnCl As System.Web.UI.Control = Nothing
        Select Case OfType
            ' Currency: the yen label is added to the cell first, and the box is appended after it
            ' further down. Non-numeric values show 0.
            Case 0 '货币
                Dim t As New System.Web.UI.WebControls.TextBox
                Dim Lab As System.Web.UI.WebControls.Label
                Lab = New System.Web.UI.WebControls.Label
                Lab.Text = "￥"
                tCl.Controls.Add(Lab)
                t.Text = IIf(IsNumeric(Val), Val, 0.0)
                rtnCl = t
            Case 1 '文本
                Dim t As New System.Web.UI.WebControls.TextBox
                t.Style.Add("width", "100%")
                t.Text = IIf(IsDBNull(Val), "", Val)
                rtnCl = t
            Case 2 '数字
                Dim t As New System.Web.UI.WebControls.TextBox
                ' Numbers: non-numeric or null values leave the box empty rather than showing 0.
                If IsNumeric(Val) Then
                    t.Text = Val
                End If
                rtnCl = t
            Case 3 '日期
                Dim t As New System.Web.UI.WebControls.TextBox
                t.Style.Add("width", "20%")
                If IsDate(Val) Then t.Text = CDate(Val).ToShortDateString
                t.EnableViewState = False
                rtnCl = t

                Dim tH As System.Web.UI.HtmlControls.HtmlInputButton '添加选择按钮
                tH = New System.Web.UI.HtmlControls.HtmlInputButton("button")
                tH.Value = "选择"
                ' The button passes the box's client ID (txt plus field name) to ShowDateTime. The
                ' box itself is inserted at index 0 later, so it renders before this button.
                tH.Attributes.Add("onclick", "ShowDateTime(txt" & Fcn & ",'date' );")
                tH.Attributes("lang") = Rd
                tCl.Controls.Add(tH)
            Case 4 '时间
                Dim t As New System.Web.UI.WebControls.TextBox
                t.Style.Add("width", "25%")
                If IsDate(Val) Then t.Text = CDate(Val).ToLongTimeString
                rtnCl = t
            Case 5 '长文本
                Dim t As New System.Web.UI.WebControls.TextBox
                t.Style.Add("width", "100%")
                t.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
                t.Text = IIf(IsDBNull(Val), "", Val)
                rtnCl = t
            ' Options come from the comma-separated SubItems. With no SubItems the list stays
            ' empty; that is how the Page_Load drop-downs arrive before GetDropDownList fills
            ' them.
            Case 6 '下拉选项
                Dim dl As New System.Web.UI.WebControls.DropDownList
                rtnCl = dl

                If SubItems IsNot Nothing Then
                    Dim fts() As String = SubItems.ToString.Split(",")
                    If IsDBNull(Val) Then Val = ""
                    With dl
                        Dim i As Short
                        For i = 0 To fts.Length - 1 Step 1
                            .Items.Add(fts(i))
                            If (Val = fts(i)) Then
                                .SelectedIndex = i
                            End If
                        Next
                        ' After the loop i equals fts.Length, which is the index of this blank
                        ' item. With SubItems "A,B" and Val "C", the list is A, B, "" and index 2
                        ' (the blank) is selected.
                        .Items.Add("")
                        If Val <> .SelectedValue Then
                            .SelectedIndex = i
                        End If
                    End With
                End If
            Case 7 '复选项
                ' Checked only when the value is "1". theSave stores 1 for a posted "on" and an
                ' empty string otherwise, matching this test.
                Dim cb As New System.Web.UI.HtmlControls.HtmlInputCheckBox
                If Not IsDBNull(Val) Then
                    If Val = "1" Then cb.Checked = True
                End If
                rtnCl = cb
            Case 8 '列出文件
                Dim tX As System.Web.UI.WebControls.TextBox = New System.Web.UI.WebControls.TextBox
                tX.Style.Add("width", "80%")
                tX.Text = Val
                rtnCl = tX
                Dim tH As System.Web.UI.HtmlControls.HtmlInputButton
                tH = New System.Web.UI.HtmlControls.HtmlInputButton("button")
                tH.Value = "多选…"
                ' The multi-select button passes the text box and the raw SubItems string to
                ' ShowWbxz.
                tH.Attributes.Add("onclick", "ShowWbxz(txt" & Fcn & ",'" & SubItems & "');")
                tH.Attributes.Add("lang", Rd)
                tCl.Controls.Add(tH)
        End Select

        ' The check box is an HTML control, not a WebControl, so it needs its own cast. Both
        ' branches set the same ID, view-state and lang settings.
        If OfType = 7 Then
            With DirectCast(rtnCl, System.Web.UI.HtmlControls.HtmlInputCheckBox)
                .ID = "txt" & Fcn
                .EnableViewState = False
                .Attributes("lang") = Rd
            End With
        Else
            With DirectCast(rtnCl, System.Web.UI.WebControls.WebControl)
                .ID = "txt" & Fcn
                .EnableViewState = False
                .Attributes("lang") = Rd
            End With
        End If
        ' Currency boxes are appended after the yen label. All other types go to index 0, ahead of
        ' any button already placed in the cell.
        If OfType = 0 Then
            tCl.Controls.Add(rtnCl)
        Else
            tCl.Controls.AddAt(0, rtnCl)
        End If
        Return rtnCl
    End Function
    ''' <summary>
    ''' 获取下拉列表
    ''' </summary>
    ''' <param name="tdl"></param>
    ''' <param name="Fcn"></param>
    ''' <param name="Val"></param>
    ''' <remarks></remarks>
    Private Sub GetDropDownList(ByVal tdl As System.Web.UI.WebControls.DropDownList, ByVal Fcn As String, ByVal Val As Object)
        Dim i As Short, TI As Short
        Dim rs As DataTable
        Dim tv As String

        ' Fills a drop-down from a lookup table for each supported field and selects the stored
        ' value. Field names not listed here leave the list empty.
        Select Case Fcn
            ' Item text is bgqx and the value is ID. A null stored value becomes 0 before it is
            ' compared with each ID.
            Case "BGQX"
                tv = IIf(IsDBNull(Val), 0, Val)

                Dim g As New ZaltaTro.ClTo_G.Cls_GetBGQX
                rs = g.GetBGQX(cnn)
                For i = 0 To rs.Rows.Count - 1
                    tdl.Items.Add(rs.Rows(i).Item("bgqx"))
                    TI = tdl.Items.Count - 1
                    tdl.Items(TI).Value = rs.Rows(i).Item("ID")
                    If (tv = rs.Rows(i).Item("ID")) Then
                        tdl.SelectedIndex = TI
                    End If
                Next
            ' Items are "QZH-QZName" with no separate value, so the posted value is the text
            ' itself and matching is done by text.
            Case "QZH"
                tv = IIf(IsDBNull(Val), "", Val)

                Dim g As New ZaltaTro.ClTo_G.Cls_GetQZH
                rs = g.GetQZH(cnn)
                For i = 0 To rs.Rows.Count - 1
                    tdl.Items.Add(rs.Rows(i).Item("QZH") & "-" & rs.Rows(i).Item("QZName"))
                    TI = tdl.Items.Count - 1
                    If tv = tdl.Items(TI).Text Then
                        tdl.SelectedIndex = TI
                    End If
                Next

                ' A DropDownList with items reports index 0 as selected when nothing matched. So a
                ' stored value missing from the table, for example "X", is appended and selected
                ' rather than lost.
                If Not (tdl.SelectedItem Is Nothing) AndAlso tv <> tdl.SelectedItem.Text Then
                    tdl.Items.Add(tv)
                    TI = tdl.Items.Count - 1
                    tdl.SelectedIndex = TI
                    tdl.Items(TI).Value = tdl.SelectedItem.Text
                End If
                ' The blank choice is only added when a value is stored. An empty stored value was
                ' already appended as "" above if the list had items.
                If tv <> "" Then
                    tdl.Items.Add("")
                End If
            ' A null level defaults to a fixed name. Matching is by Name, but the value is MjID,
            ' which theSave writes into MjID.
            Case "Mj"
                tv = IIf(IsDBNull(Val), "平件", Val)
                Dim g As New ZaltaTro.ClTo_G.Cls_GetMj
                rs = g.GetMj(cnn)
                For i = 0 To rs.Rows.Count - 1
                    tdl.Items.Add(rs.Rows(i).Item("Name"))
                    TI = tdl.Items.Count - 1
                    tdl.Items(TI).Value = rs.Rows(i).Item("MjID")
                    If (tv = rs.Rows(i).Item("Name")) Then
                        tdl.SelectedIndex = TI
                    End If
                Next
            Case "State"
                ' The value is ID, compared with the stored State; null becomes 0.
                tv = IIf(IsDBNull(Val), 0, Val)
                Dim g As New ZaltaTro.ClTo_G.Cls_GetState
                rs = g.GetState(cnn)
                For i = 0 To rs.Rows.Count - 1
                    tdl.Items.Add(rs.Rows(i).Item("StateName"))
                    tdl.Items(tdl.Items.Count - 1).Value = rs.Rows(i).Item("ID")
                    TI = tdl.Items.Count - 1
                    tdl.Items(TI).Value = rs.Rows(i).Item("ID")
                    If (tv = rs.Rows(i).Item("ID")) Then
                        tdl.SelectedIndex = TI
                    End If
                Next
            ' Rela is stored as prefix#id*info and only the middle part is selectable. For example
            ' "P#12*x" selects ID 12; an empty middle becomes "0".
            Case "Rela"
                tv = IIf(IsDBNull(Val), "", Val)
                Dim tyv As String
                If tv = "" Then
                    tyv = " | # *"
                Else
                    tyv = tv
                    If tyv.IndexOf("#"c) = -1 Then
                        tyv = " | # *"
                    Else
                        tv = tyv.Split("#")(1).Split("*")(0).Trim
                        If tv = "" Then
                            tv = 0
                        End If
                    End If
                End If
                Dim g As New ZaltaTro.ClTo_G.Cls_GetRelaSele
                g.CID = CID
                rs = g.GetRelaSele(cnn)
                For i = 0 To rs.Rows.Count - 1
                    tdl.Items.Add(rs.Rows(i).Item("Subject"))
                    TI = tdl.Items.Count - 1
                    tdl.Items(TI).Value = rs.Rows(i).Item("ID")
                    If (tv = rs.Rows(i).Item("ID").ToString) Then
                        tdl.SelectedIndex = TI
                    End If
                Next
                ' The trailing blank item has an empty value and always exists, so SelectedItem
                ' cannot be Nothing here. Any stored id not found in the list selects the blank.
                tdl.Items.Add("")
                TI = tdl.Items.Count - 1
                tdl.Items(TI).Value = ""
                If (tv <> tdl.SelectedItem.Value) Then
                    tdl.SelectedIndex = TI
                End If
            Case "Emergency"
                tv = IIf(IsDBNull(Val), "", Val)
                ' For Kind 1 two fixed options are offered instead of the lookup table.
                If Kind = 1 Then
                    tdl.Items.Add("男")
                    tdl.Items.Add("女")
                Else
                    Dim g As New ZaltaTro.ClTo_G.Cls_GetEmergency
                    rs = g.GetEmergency(cnn)
                    For i = 0 To rs.Rows.Count - 1
                        tdl.Items.Add(rs.Rows(i).Item("Emergency"))
                    Next
                End If
                For i = 0 To tdl.Items.Count - 1
                    If (tv = tdl.Items(i).Text) Then
                        tdl.SelectedIndex = i
                    End If
                Next
                ' Unmatched stored text is appended and selected so that a save keeps it.
                ' Otherwise a blank option is offered.
                If tv <> tdl.SelectedItem.Text Then
                    tdl.Items.Add(tv)
                    tdl.SelectedIndex = tdl.Items.Count - 1
                Else
                    tdl.Items.Add("")
                End If

        End Select
    End Sub
    ''' <summary>
    ''' 保存
    ''' </summary>
    ''' <param name="sFcn"></param>
    ''' <param name="mRow"></param>
    ''' <param name="Rsof"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function theSave(ByVal sFcn() As String, ByVal mRow As DataRow, ByVal Rsof As DataTable) As Boolean
        Dim i As Short
        Dim rows As DataRow()
        Dim TI As Short
        Dim tV As String
        Dim zb As Boolean

        Dim uCa As New ZaltaTro.ClTo_U.Cls_UpdateCatalog '创建一个案卷类
        Dim uGQ As ZaltaTro.ClTo_U.Cls_UpdateGoodsMaxMin '创建一个数量类
        Dim utc As New ZaltaTro.ClTo_U.Cls_UpdateOtherFieldValue
        uGQ = Nothing

        uCa.CID = CID
        utc.CID = CID

        uCa.Subject = mRow.Item("Subject")

        uCa.FileDate = IIf(IsDBNull(mRow.Item("FileDate")), Now().ToShortDateString, mRow.Item("FileDate"))
        uCa.Tag = IIf(IsDBNull(mRow.Item("Tag")), "", mRow.Item("Tag"))
        uCa.Author = IIf(IsDBNull(mRow.Item("Author")), "", mRow.Item("Author"))
        ' The defaults in these lines, such as 8 for MjID and 1 for BGQX, are what the catalog
        ' update receives when the column is null.
        uCa.MjID = IIf(IsDBNull(mRow.Item("MjID")), 8, mRow.Item("MjID"))
        uCa.Emergency = IIf(IsDBNull(mRow.Item("Emergency")), "", mRow.Item("Emergency"))
        '==================页数的保存方式=================
        uCa.Quantity = IIf(IsDBNull(mRow.Item("Quantity")), 0, mRow.Item("Quantity"))
        uCa.Pages = IIf(IsDBNull(mRow.Item("Pages")), 0, mRow.Item("Pages"))
        '==================
        uCa.GeogID = IIf(IsDBNull(mRow.Item("GeogID")), "", mRow.Item("GeogID"))
        uCa.QZH = IIf(IsDBNull(mRow.Item("QZH")), "", mRow.Item("QZH"))
        uCa.ZTC = IIf(IsDBNull(mRow.Item("ZTC")), "", mRow.Item("ZTC"))
        uCa.FLH = IIf(IsDBNull(mRow.Item("FLH")), "", mRow.Item("FLH"))
        uCa.Description = IIf(IsDBNull(mRow.Item("Description")), "", mRow.Item("Description"))
        uCa.BGQX = IIf(IsDBNull(mRow.Item("BGQX")), 1, mRow.Item("BGQX"))
        ' This default keeps the prefix#middle*info shape, so the Split calls in the Rela case
        ' always find a "#".
        uCa.Rela = IIf(IsDBNull(mRow.Item("Rela")), " | # *", mRow.Item("Rela"))
        uCa.State = IIf(IsDBNull(mRow.Item("State")), 0, mRow.Item("State"))

        For i = 0 To sFcn.Length - 1

            ' Fields in Cls_ProName.strWich(Kind) update the catalog row. All other fields are
            ' treated as extra fields and written one at a time.
            If ZaltaTro.ClToMod.Cls_ProName.strWich(Kind).IndexOf(sFcn(i)) > -1 Then '不是其它项目
                ' Without write rights standard fields are skipped and zb stays False, so neither
                ' the catalog nor the quantity limits are updated.
                If Not Grt.CanWrite Then Continue For '无写权限则不存标准属性项
                zb = True
                With uCa
                    tV = Request.Form("txt" & sFcn(i))
                    Select Case sFcn(i)
                        Case "Subject"
                            ' An empty subject returns False so the form is redrawn. Extra-field
                            ' values written earlier in this loop stay saved.
                            If tV.Length = 0 Then
                                Response.Write("<Script>alert('主题不能为空')</Script>")
                                Exit Function
                            End If
                            .Subject = tV
                        Case "FileDate"
                            ' A missing or invalid date is replaced by today's date rather than
                            ' rejected.
                            If tV = "" Or Not IsDate(tV) Then
                                tV = Now().ToShortDateString
                            End If
                            .FileDate = CDate(tV)
                        Case "Tag"
                            .Tag = tV
                        Case "Author"
                            .Author = tV
                        Case "Mj"
                            .MjID = tV
                        Case "Emergency"
                            .Emergency = tV
                        Case "Quantity"
                            .Quantity = IIf(IsNumeric(tV), tV, 0)
                        Case "Pages"
                            .Pages = IIf(IsNumeric(tV), tV, 0)
                        Case "GeogID"
                            .GeogID = tV
                        Case "QZH"
                            .QZH = tV
                        Case "ZTC"
                            .ZTC = tV
                        Case "FLH"
                            .FLH = tV
                        Case "Description"
                            .Description = tV
                        Case "BGQX"
                            .BGQX = tV
                        Case "Rela"
                            tV = IIf(uCa.Rela = "", " | # *", uCa.Rela)
                            '前缀 分隔符#后缀 [*信息]
                            .Rela = tV.Split("#")(0) & "#" & Request.Form("txt" & sFcn(i)) & "*" & (tV & "*").Split("*")(1)
                        Case "QMax"
                            ' The quantity updater is created on first use by either QMax or QMin.
                            ' It is saved only if one of them was posted.
                            If uGQ Is Nothing Then
                                uGQ = New ZaltaTro.ClTo_U.Cls_UpdateGoodsMaxMin
                                uGQ.CID = CID
                            End If
                            uGQ.MaxQuantity = tV
                        Case "QMin"
                            If uGQ Is Nothing Then
                                uGQ = New ZaltaTro.ClTo_U.Cls_UpdateGoodsMaxMin
                                uGQ.CID = CID
                            End If
                            uGQ.MinQuantity = tV
                        ' These dates are written at once through Cls_ReFieldValue, apart from the
                        ' catalog update; values that are not dates are ignored.
                        Case "StartDate", "EndDate"
                            If IsDate(tV) Then
                                Dim cr As New ZaltaTro.ClTo_R.Cls_ReFieldValue
                                cr.ID = CID
                                cr.FieldName = sFcn(i)
                                cr.FieldValue = tV
                                cr.ReFieldValue(cnn)
                            End If
                    End Select
                End With
            Else
                rows = db_rs.Select("Name='" & sFcn(i) & "'")
                If rows.Length > 0 Then
                    ' The threshold here is 16384, so 16385 becomes 1.
                    TI = IIf(rows(0)("otright") > 16384, rows(0)("otright") - &H4000, rows(0)("otright"))
                    ' True converts to -1, so TI And True equals TI and any nonzero value counts
                    ' as writable.
                    If TI And True Then '可写入
                        utc.Sequence = rows(0).Item("Sequence")
                        tV = Request.Form("txt" & sFcn(i))
                        ' Type 4 is normalised to a time string, or an empty string if it is
                        ' invalid. An unchecked box posts nothing, so type 7 stores "" for
                        ' anything but "on".
                        Select Case rows(0)("OfType").ToString
                            Case 4
                                If IsDate(tV) Then
                                    tV = CDate(tV).ToLongTimeString
                                Else
                                    tV = ""
                                End If
                            Case 7
                                tV = IIf(tV = "on", 1, "")
                        End Select
                        utc.Value = tV
                        utc.UpdateOtherFieldValue(cnn)
                    End If
                End If
            End If

        Next

        ' Catalog and quantity updates run only if a standard field was processed. Any exception
        ' shows an alert and returns False.
        If zb Then '进行保存
            Try
                uCa.UpdateCatalog(cnn)
                If Not uGQ Is Nothing Then
                    uGQ.UpdateGoodsMaxMin(cnn)
                End If
            Catch ex As Exception
                Response.Write("<Script>alert('标准属性项输入有错,或不能赋空值,或类型不配,请检查!')</Script>")
                Exit Function
            End Try
        End If

        theSave = True
        ' On success the script increments the parent window's isClose counter.
        Response.Write("<Script>window.parent.isClose++</Script>")
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Gztc(ByVal temp As String) As String
        Dim ztc As New ZaltaTro.ClTo_Z.Cls_ZTCby()
        Dim result As Integer
        ztc.Temp = temp
        result = ztc.ZTCby(clPub.cnQuatatix)
        If result <> 0 Then
            Gztc = ztc.ZTC
        Else
            Gztc = ""
        End If
        clPub.cnQuatatix.Close()
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Gflh(ByVal temp As String) As String
        Dim ztc As New ZaltaTro.ClTo_Z.Cls_ZTCby()
        Dim result As Integer
        ztc.Temp = temp
        result = ztc.ZTCby(clPub.cnQuatatix)
        If result <> 0 Then
            Gflh = ztc.FLH
        Else
            Gflh = ""
        End If
        clPub.cnQuatatix.Close()
    End Function
    ''' <summary>
    ''' 查询是否有相同的主题名称
    ''' </summary>
    ''' <param name="CID">案卷ID</param>
    ''' <param name="Tag">主题名称</param>
    ''' <returns>存在相同的主题名称 则为真</returns>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function dltag(ByVal CID As Long, ByVal Tag As String) As Boolean

        ' When DolikeTag is off, no lookup runs and the answer is always False.
        If ClsPub.DolikeTag Then
            cnn = clPub.cnQuatatix
            clPub.Gca.CID = CID
            Dim mRow As DataRow = clPub.Gca.GetCatalog(cnn).Rows(0) '获取案卷数据行
            Dim Clu As New ZaltaTro.ClTo_U.Cls_UniqueName
            ' The catalog row supplies the parent id that the uniqueness check runs under.
            Clu.PID = mRow.Item("PID")
            Clu.CID = CID
            Clu.Suffix = "Tag"
            Clu.Subject = Tag
            Clu.UniqueName(cnn)
            cnn.Close()
            ' A duplicate is reported when UniqueName changed Subject away from the tag it was
            ' given.
            Return Not (Clu.Subject = Tag)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Closes the page connection if Page_Load or dltag assigned one.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub
End Class
