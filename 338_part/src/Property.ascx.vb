' Builds the property page for one catalog item: it loads the item's catalog row and the user's
' rights, then decides which action links and which tabs to show. It renders a tab strip plus one
' content cell per tab, and most cells hold an iframe that points at a card page. The host page
' must set PutCID, cnQuatatix and, if wanted, DefDisp and IsTl before Load runs, because Page_Load
' reads all of them. The tab labels are gathered into one comma-separated string, and its split
' order fixes each tab's index, its clicktab argument, its content cell and its IFRAME_ id.
' GetPNtype turns a list-tab label into the Card code passed to Card_OT.aspx.
Imports GIS_ZaltaTro
Imports GIS_ZaltaTro.ICSSdBsClass
Imports ZaltaTro.ClTo_E
Imports GIS_ZaltaTro.GIS_BelnezoPager
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_G
Imports System.Data.SqlClient
Imports System.Web.UI

Partial Class Property_Property
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' When true, TableOF (the additional-properties table) is hidden, which removes the second tab
    ''' and changes the first card page.
    ''' </summary>
    Dim i_DefDisp As Boolean
    ''' <summary>
    ''' Item id parsed from the PutCID hidden field; Page_Load exits early unless it is above zero.
    ''' </summary>
    Dim i_CID As Long
    Dim i_IsTl As Short
    Dim c_PutCID As HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Connection supplied by the host through cnQuatatix; every query in Page_Load uses it, and
    ''' its DataSource and Database also go into the test link URL.
    ''' </summary>
    Dim cnn As SqlConnection

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Me.Context.Profile
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property
    Public WriteOnly Property DefDisp() As Byte
        Set(ByVal Value As Byte)
            ' Any nonzero byte counts as true. Because the setter also changes TableOF.Visible, it
            ' must run before Page_Load, which decides the tab layout from that flag.
            i_DefDisp = IIf(Value, True, False)
            TableOF.Visible = Not i_DefDisp
        End Set
    End Property
    Public Property IsTl() As Short
        Get
            IsTl = i_IsTl
        End Get
        Set(ByVal Value As Short)
            i_IsTl = Value
        End Set
    End Property
    Public WriteOnly Property PutCID() As HtmlControls.HtmlInputHidden
        Set(ByVal Value As HtmlControls.HtmlInputHidden)
            c_PutCID = Value
            ' CLng throws if the hidden field's value is not numeric. Page_Load later adds a
            ' "lang" attribute to this same field, so the field must be assigned before Load.
            i_CID = CLng(c_PutCID.Value)
        End Set
    End Property
    Public WriteOnly Property cnQuatatix() As SqlClient.SqlConnection
        Set(ByVal belnezo_cn As SqlClient.SqlConnection)
            cnn = belnezo_cn
        End Set
    End Property

    Private Sub SetPageNoCache()
        Response.Buffer = True
        ' Setting an expiry in the past together with the no-cache headers makes the browser
        ' request the page again instead of reusing a cached copy.
        Response.ExpiresAbsolute = Now().AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPageNoCache()
        Dim CheckBox_fklx As New HtmlControls.HtmlInputCheckBox, a_logicCard() As String = {"JB", "RY", "DW", "ZC", "MB"}, Suffix_, gdbh_ As String
        Dim htmlstring As New System.Text.StringBuilder, kp As HtmlControls.HtmlGenericControl, Kind_, Mode_ As Short, tableRow As HtmlControls.HtmlGenericControl, TDcontent() As String, DVinfoCell() As HtmlControls.HtmlContainerControl
        Dim clsgetRight As New Cls_GetRight
        Dim Catalog As Cls_GetCatalog, i As Short, tables As DataTable, row As DataRow, IsPic As Cls_ExistsFileContent
        Dim hpic As HtmlControls.HtmlAnchor

        '设置复选框属性
        CheckBox_fklx.Attributes.Add("ID", "Cat_Edit")
        CheckBox_fklx.Attributes.Add("onclick", "javascript:CheckSet(this)")
        TDdo.Controls.AddAt(0, CheckBox_fklx)

        ' An IsTl of 3 pre-checks the Cat_Edit box; any other value hides the TDoftao cell.
        If i_IsTl = 3 Then
            CheckBox_fklx.Checked = True
        Else
            TDoftao.Style.Add("display", "none")
        End If
        If i_CID > 0 Then
            '取编目
            Catalog = New Cls_GetCatalog
            Catalog.CID = i_CID
            ' Only the first row is used; an empty result would throw on Rows(0).
            tables = Catalog.GetCatalog(cnn) : row = tables.Rows(0)
            Suffix_ = row.Item("Suffix") : Kind_ = row.Item("Kind") : Mode_ = row.Item("Mode")
            gdbh_ = IIf(IsDBNull(row.Item("GDBH")), "", row.Item("GDBH"))
            ' A suffix that begins with "." is treated as a file item and gets the number,
            ' identifier and archive-number labels. Any other suffix clears all three link cells.
            If Suffix_.IndexOf("."c) = 0 Then
                LabFileNO.Text = "顺序号：<br>&nbsp;&nbsp;&nbsp;" & IIf(IsDBNull(row.Item("FileNO")), "", row.Item("FileNO"))
                LabBiaoSi.Text = "标识：<br>&nbsp;&nbsp;&nbsp;" & IIf(row.Item("category_no") Is DBNull.Value, "", row.Item("category_no"))
                txtGDBH.Text = IIf(gdbh_ = "", "", "归档编号：" & ControlChars.Lf & "  " & gdbh_)

                ' Because And binds tighter than Or, the TDWbxg cell is cleared when the suffix is
                ' neither .HTM nor .HTML, or when Kind_ is not 0.
                If Not (Suffix_.ToUpper = ".HTM") And Not (Suffix_.ToUpper = ".HTML") Or Not (Kind_ = 0) Then
                    TDWbxg.Controls.Clear()
                End If

                If Kind_ <> 0 Then
                    TDGhzw.Controls.Clear() : TDTymb.Controls.Clear()
                End If
            Else
                TDGhzw.Controls.Clear() : TDTymb.Controls.Clear() : TDWbxg.Controls.Clear()
            End If

            row = Nothing
            clsgetRight.ID = i_CID
            clsgetRight.GetRight(cnn)
            ' The item becomes read-only when Mode_ is 51, when "Tpls" appears after the first
            ' character of the suffix, or when the user can write neither standard nor other
            ' fields. In that case the checkbox is disabled and every action cell is cleared.
            If Mode_ = 51 Or Suffix_.IndexOf("Tpls") > 0 Or (Not clsgetRight.CanWrite And Not clsgetRight.CanOtherFieldWrite) Then
                CheckBox_fklx.Disabled = True
                TDGhzw.Controls.Clear() : TDTymb.Controls.Clear() : TDWbxg.Controls.Clear() : TDoftao.Controls.Clear()
            ElseIf clsgetRight.CanWrite And Not clsgetRight.CanOtherFieldWrite Then
                TDoftao.Controls.Clear()
                ' The lang value on the hidden CID field records the write combination: 2 for
                ' standard fields only, 3 for other fields only, 6 for both.
                c_PutCID.Attributes.Add("lang", 2)
            Else
                ' Outside the read-only and standard-only cases, the TDoftao cell survives only
                ' when bit 32768 of RightCode is set.
                If (clsgetRight.RightCode And 32768) <> 32768 Then
                    TDoftao.Controls.Clear()
                End If
                If Not clsgetRight.CanWrite And clsgetRight.CanOtherFieldWrite Then
                    TDGhzw.Controls.Clear() : TDTymb.Controls.Clear() : TDWbxg.Controls.Clear()
                    c_PutCID.Attributes.Add("lang", 3)
                Else
                    c_PutCID.Attributes.Add("lang", 6)
                End If
            End If
        Else
            Exit Sub
        End If
        '得到属性页名称
        If TableOF.Visible Then
            htmlstring.Append("标准属性,附加属性")
        Else
            htmlstring.Append("属性")
        End If
        ' A suffix beginning with "#" forces Kind_ to 0, so such items follow the basic-item tab
        ' path and use the "JB" card later.
        If Suffix_.IndexOf("#"c) = 0 Then Kind_ = 0
        If Kind_ = 0 Then
            If clsgetRight.CanReadFile Then
                If Suffix_.IndexOf("."c) = 0 Then
                    htmlstring.Append(",文件清单")
                    If ClsPub.nUserVer > 2 Then htmlstring.Append(",邮送清单")
                Else
                    If Not CheckBox_fklx.Disabled And Suffix_ = "#OTHERFIELDTEMPLATE" = False Then

                        If clsgetRight.RightCode And -1 And gdbh_ = "mireMexSearch" = False Then

                            ' For "#" items that are editable and not the field template, this
                            ' relabels the identifier and adds the replace, delete and test links.
                            LabBiaoSi.Text = "网页格式文件："
                            hpic = New HtmlControls.HtmlAnchor
                            hpic.InnerText = "更换"
                            hpic.HRef = "#"
                            hpic.Attributes.Add("onclick", "javascript:fGkzw()")
                            TDGhzw.Controls.Add(hpic)
                            hpic = New HtmlControls.HtmlAnchor
                            hpic.InnerText = "删除"
                            hpic.HRef = "#"
                            hpic.Attributes.Add("onclick", "javascript:fDelFile()")
                            TDTymb.Controls.Add(hpic)
                            IsPic = New Cls_ExistsFileContent : IsPic.CID = i_CID
                            hpic = New HtmlControls.HtmlAnchor
                            hpic.InnerText = "测试"
                            hpic.Target = "_blank"
                            ' The test URL is built in HRef only so that it can be copied into the
                            ' onclick handler. HRef is then emptied so that the link itself does
                            ' not navigate.
                            hpic.HRef = "../File/ReadFile.aspx?SV=" & cnn.DataSource & "&DB=" & cnn.Database & "&CID=" & CStr(i_CID)
                            hpic.Attributes.Add("onclick", "dialogArguments.open('" & hpic.HRef & "')")
                            hpic.HRef = ""
                            hpic.Style.Add("CURSOR", "hand")
                            TDWbxg.Controls.Add(hpic)
                            ' When ExistsFileContent returns 0, the delete and test cells are
                            ' hidden.
                            If IsPic.ExistsFileContent(cnn) = 0 Then TDTymb.Style.Add("display", "none") : TDWbxg.Style.Add("display", "none")
                        End If
                    End If
                End If
                htmlstring.Append(",批注清单")
                ' Borrow tabs appear only for file items or the "#Archive" suffix, and the copies
                ' tab also needs CanBorrow.
                If Suffix_.IndexOf("."c) = 0 Or Suffix_ = "#Archive" Then
                    htmlstring.Append(",借阅清单")
                    If clsgetRight.CanBorrow Then htmlstring.Append(",份数清单")
                End If
            End If
            LabName.Text = "基本"
        Else
            ' Kind_ values 1 to 4 pick the label; any other nonzero value leaves LabName
            ' unchanged.
            Select Case Kind_
                Case 1
                    LabName.Text = "人员"
                Case 2
                    LabName.Text = "单位"
                Case 3
                    LabName.Text = "资产"
                Case 4
                    LabName.Text = "物品"
            End Select
            If clsgetRight.CanReadFile Then
                htmlstring.Append(",文件清单")
                ' Stock-in and issue-record tabs appear only for Kind_ 4 when the user also has
                ' borrow rights.
                If Kind_ = 4 And clsgetRight.CanBorrow Then htmlstring.Append(",进货记录,领用记录")
                htmlstring.Append(",批注清单,描述") '批注清单

            End If
        End If
        ' The log tab appears when the user is the manager, can borrow, or owns the item.
        If clsgetRight.isLeiXinManger Or clsgetRight.CanBorrow Or clsgetRight.Owner = clsgetRight.OperationUid Then htmlstring.Append(",日志清单")
        ' Suffixes starting with "#", other than the field template, get a search tab when GDBH is
        ' mireMexSearch and a statistics tab otherwise.
        If Suffix_.IndexOf("#") = 0 And Suffix_ <> "#OTHERFIELDTEMPLATE" Then
            If gdbh_ = "mireMexSearch" Then htmlstring.Append(",搜索条件") Else htmlstring.Append(",统计")
            ' Items with a "#" suffix have no file-list cell.
            TDWqwj.Controls.Clear()
        End If
        TDcontent = htmlstring.ToString.Split(","c)
        ' DVinfoCell gets one slot per tab label, so DVinfoCell(i) is tab i's content cell.
        ReDim DVinfoCell(TDcontent.Length - 1)
        'comment
        tableRow = New HtmlControls.HtmlGenericControl("DIV")
        tableRow.ID = "comment"
        tableRow.Attributes.Add("class", "comment")
        TDrd.Controls.Add(tableRow)
        'fods
        kp = New HtmlControls.HtmlGenericControl("DIV")
        kp.ID = "fods"
        kp.Attributes.Add("class", "fods")
        tableRow.Controls.Add(kp)
        tableRow = New HtmlControls.HtmlGenericControl("DIV")
        tableRow.Attributes.Add("class", "cfods")
        kp.Controls.Add(tableRow)
        For i = 0 To TDcontent.Length - 1 Step 1
            kp = New HtmlControls.HtmlGenericControl("DIV")
            ' The index passed to clicktab is the same index used for DVinfoCell and for the
            ' IFRAME_ ids, so reordering labels shifts all of them together.
            kp.Attributes.Add("onclick", "javascript:clicktab(" & CStr(i) & ",this)")
            kp.Attributes.Add("class", IIf(i = 0, "sfod", "ufod"))
            ' When the user cannot read other fields, the additional-properties tab (index 1)
            ' loses its click handler and is shown disabled.
            If i = 1 And TableOF.Visible = True AndAlso Not clsgetRight.CanOtherFieldRead Then
                kp.Attributes("onclick") = ""
                kp.Attributes("class") = "nfod"
                kp.Attributes.Add("title", "你没有附加属性阅读权！")
                kp.Disabled = True
            End If
            kp.InnerText = TDcontent(i)
            tableRow.Controls.Add(kp)
        Next
        ' Empty "nfod" divs pad the strip to eight slots. For example, 5 labels add slots 5 to 7,
        ' and 8 or more labels add none.
        For i = TDcontent.Length To 7 '最多显示个

            kp = New HtmlControls.HtmlGenericControl("DIV")
            kp.Attributes.Add("class", "nfod")
            tableRow.Controls.Add(kp)
        Next

        tableRow.Controls.Add(TableMessImg)

        kp = New HtmlControls.HtmlGenericControl("DIV")
        kp.ID = "fodt"
        ' tableRow is the "cfods" div here, so its Parent is "fods"; the "fodt" content area is
        ' placed in "fods" after the tab strip.
        tableRow.Parent.Controls.Add(kp)

        For i = 0 To TDcontent.Length - 1 Step 1
            tableRow = New HtmlControls.HtmlGenericControl("DIV")
            tableRow.Attributes.Add("class", "fodinfo")
            DVinfoCell(i) = tableRow
            kp.Controls.Add(tableRow)
        Next
        IFRAME_Img.Attributes.Add("src", "ProImage.aspx?ItemID=" & CStr(i_CID))
        tableRow = New HtmlControls.HtmlGenericControl("DIV")
        tableRow.Attributes.Add("id", "DVbz")
        tableRow.Attributes.Add("style", "MARGIN: 0px")
        TDdv.Controls.Add(tableRow)
        ' IFRAME_0 holds the first tab's card and gets a real src, so it loads with the page.
        kp = New HtmlControls.HtmlGenericControl("IFRAME")
        tableRow.Controls.Add(kp)
        kp.Attributes.Add("id", "IFRAME_0")
        kp.Attributes.Add("class", "frameMB")
        kp.Attributes.Add("frameborder", "no")
        If TableOF.Visible Then
            kp.Attributes.Add("scrolling", "no")
            ' a_logicCard is indexed by Kind_, so Kind_ 2 gives Card_TDW.aspx. A Kind_ above 4
            ' would be out of range.
            kp.Attributes.Add("src", "Card_T" & a_logicCard(Kind_) & ".aspx?ItemID=" & CStr(i_CID))
        Else
            kp.Attributes.Add("src", "Card_TZH.aspx?ItemID=" & CStr(i_CID))
        End If
        ' The existing TableBZ control is moved into the first tab's cell.
        DVinfoCell(0).Controls.Add(TableBZ)
        tableRow = New HtmlControls.HtmlGenericControl("DIV")
        tableRow.Attributes.Add("id", "DVwb")
        tableRow.Attributes.Add("style", "DISPLAY: none;MARGIN: 0px")
        TDdv.Controls.Add(tableRow)
        kp = New HtmlControls.HtmlGenericControl("IFRAME")
        tableRow.Controls.Add(kp)
        kp.Attributes.Add("id", "IFRAME_9")
        kp.Attributes.Add("class", "frameMB")
        kp.Attributes.Add("frameborder", "no")
        kp.Attributes.Add("scrolling", "no")
        ' This frame and the later ones keep their URL in lang, not src, so the browser does not
        ' load them when the page is rendered.
        kp.Attributes.Add("lang", "Card_ZW.aspx?CID=" & CStr(i_CID))

        '文件清单
        If clsgetRight.CanReadFile And Suffix_.IndexOf(".") = 0 Then
            tableRow = New HtmlControls.HtmlGenericControl("DIV")
            tableRow.Attributes.Add("id", "DVwj")
            tableRow.Attributes.Add("style", "DISPLAY: none;MARGIN: 0px")
            TDdv.Controls.Add(tableRow)
            kp = New HtmlControls.HtmlGenericControl("IFRAME")
            tableRow.Controls.Add(kp)
            kp.Attributes.Add("id", "IFRAME_10")
            kp.Attributes.Add("class", "frameMB")
            kp.Attributes.Add("frameborder", "no")
            kp.Attributes.Add("scrolling", "no")
            kp.Attributes.Add("lang", "Card_OT.aspx?CID=" & CStr(i_CID) & "&Card=lswj&RIG=" & CStr(clsgetRight.CanDelFile))
        Else
            TDWqwj.Controls.Clear()
        End If


        If TableOF.Visible Then
            kp = New HtmlControls.HtmlGenericControl("IFRAME")
            ' IFRAME_1 goes inside TableOF's TDOf cell. TableOF is then moved into the second
            ' tab's cell, with RIG set from bit 32768 of RightCode.
            TableOF.FindControl("TDOf").Controls.Add(kp)
            kp.Attributes.Add("id", "IFRAME_1")
            kp.Attributes.Add("class", "frameMB")
            kp.Attributes.Add("frameborder", "no")
            kp.Attributes.Add("lang", "Card_OF.aspx?CID=" & CStr(i_CID) & "&RIG=" & CStr((clsgetRight.RightCode And 32768) > 0))
            DVinfoCell(1).Controls.Add(TableOF)
        End If

        '=================================================================================
        For i = IIf(TableOF.Visible, 2, 1) To TDcontent.Length - 1 Step 1
            kp = New HtmlControls.HtmlGenericControl("IFRAME")
            kp.Attributes.Add("id", "IFRAME_" & CStr(i))
            kp.Attributes.Add("class", "frameMC")
            kp.Attributes.Add("frameborder", "no")
            If TDcontent(i) = "统计" Then
                kp.Attributes.Add("lang", "Card_OX.aspx?CID=" & CStr(i_CID))
            ElseIf TDcontent(i) = "搜索条件" Then
                kp.Attributes.Add("lang", "Card_OS.aspx?CID=" & CStr(i_CID) & "&DB=" & ClsPub.DB & "&RIG=" & CStr(Not CheckBox_fklx.Disabled))
            Else
                ' "描述" maps to Card_OW.aspx with Card set to Kind_; other labels map to
                ' Card_OT.aspx with the GetPNtype code. For example, "批注清单" gives
                ' Card_OT.aspx?CID=…&Card=pzqd&RIG=True when the checkbox is enabled.
                kp.Attributes.Add("lang", "Card_O" & IIf(TDcontent(i) = "描述", "W", "T") & ".aspx?CID=" & CStr(i_CID) & "&Card=" & IIf(TDcontent(i) = "描述", Kind_, GetPNtype(TDcontent(i))) & "&RIG=" & CStr(Not CheckBox_fklx.Disabled))
            End If
            kp.Attributes.Add("scrolling", "no")
            DVinfoCell(i).Controls.Add(kp)
        Next
        '=================================================================================
    End Sub
    ''' <summary>
    ''' Maps a list-tab label to its Card code. Any label not listed, such as a statistics tab,
    ''' returns an empty string.
    ''' </summary>
    Private Function GetPNtype(ByRef ProName As String) As String
        'wjqd ysqd pzqd jyqd fsqd rzqd / jkjl lrjl
        Dim ReturnS As String
        Select Case ProName
            Case "文件清单"
                ReturnS = "wjqd"
            Case "邮送清单"
                ReturnS = "ysqd"
            Case "批注清单"
                ReturnS = "pzqd"
            Case "借阅清单"
                ReturnS = "jyqd"
            Case "份数清单"
                ReturnS = "fsqd"
            Case "日志清单"
                ReturnS = "rzqd"
            Case "进货记录"
                ReturnS = "jkjl"
            Case "领用记录"
                Return "lrjl"
            Case Else
                ReturnS = ""
        End Select
        Return ReturnS
    End Function
End Class
