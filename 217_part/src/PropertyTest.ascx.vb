Imports ZaltaTro
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class Property_PropertyTest
    Inherits System.Web.UI.UserControl
    Private i_DefDisp As Boolean
    Private i_CID As Int64
    Private i_IsTl As Int16
    Private pdI As New ClTo_P.Cls_PropDispInfo
    Private db_rs As DataTable
    ''' <summary>
    ''' 设置默认显示内容，mireMex.aspx or Select方式为True,Card方式等为False
    ''' </summary>
    WriteOnly Property DefDisp() As Byte
        Set(ByVal value As Byte)
            i_DefDisp = CBool(value)
            Me.TableOF.Visible = Not CBool(value)
        End Set
    End Property
    ''' <summary>
    ''' 获取点击标题的标识，1为Card方式，2为编辑附加字段，3为新建，5为查询
    ''' </summary>
    Property IsTl() As Int16
        Get
            IsTl = i_IsTl
        End Get
        Set(ByVal value As Int16)
            i_IsTl = value
        End Set
    End Property
    Private c_PutCID As HtmlInputHidden
    ''' <summary>
    ''' 获得父页面的编目ID
    ''' </summary>
    WriteOnly Property PutCID() As HtmlInputHidden
        Set(ByVal value As HtmlInputHidden)
            c_PutCID = value
            i_CID = CLng(c_PutCID.Value)
        End Set
    End Property

    Private cnn As SqlClient.SqlConnection
    WriteOnly Property cnQuatatix() As SqlClient.SqlConnection
        Set(ByVal value As SqlClient.SqlConnection)
            cnn = value
        End Set
    End Property

    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack Then
        Else
            '防止回退
            SetPageNoCache()

            Dim ot() As String  ' 其他
            Dim sx_jl As Int16  '属性目录数
            Dim ot_jl As Int16  '其他目录数
            Dim i As Int16
            Dim sortStr() As String
            Dim gdbh As String
            Dim kind As Int16
            Dim card As Int16
            Dim MjType() As String = {"JB", "RY", "DW", "ZC", "MB"}
            Dim sxString As New Text.StringBuilder
            Dim otString As New Text.StringBuilder
            Dim tdTmp As New HtmlTableCell
            Dim tdTmp0 As New HtmlTableCell
            Dim aTmp As New HtmlAnchor
            Dim trTmp As New HtmlTableRow
            Dim CheckBox_Tmp As New HtmlInputCheckBox
            Dim clRight As New ClTo_G.Cls_GetRight
            Dim bMJ As Boolean = False          '是否目录切割点
            Dim bSF As Boolean = False '是否显示超文本正文修改属性、非编辑模式
            bSF = True

            '----建立编目方式选择栏-------------------------
            CheckBox_Tmp.Attributes.Add("ID", "Cat_Edit")
            '替换标题栏左边的选择框
            CheckBox_Tmp.Attributes.Add("onclick", "javascript:CheckSet(this)")
            Me.TDnavSx.Controls.AddAt(0, CheckBox_Tmp)

            If i_IsTl = 3 Then
                CheckBox_Tmp.Checked = True
            Else
                TDoftao.Style.Add("display", "none")
            End If

#Region "前一个,后一个编目"

            Dim PLID As Int64 = LastCatalog()
            If PLID = -1 Then
                Me.Button1.Enabled = False
                Me.Button1.CssClass = "LastRecordOff"
                Me.Button1.ToolTip = "已经是第一条"
            ElseIf PLID = -2 Then
                Me.Button1.Visible = False
            End If
            Dim NLid As Int64 = NextCatalog()
            If NLid = -1 Then
                Me.Button2.Enabled = False
                Me.Button2.CssClass = "NextRecordOff"
                Me.Button2.ToolTip = "已经是最后一条"
            ElseIf NLid = -2 Then
                Me.Button2.Visible = False
            End If
#End Region
            Dim drC As DataRow
            Dim Ext As String
            If i_CID > 0 Then '取得文件后缀,判断是否在录入状态增加新的文件
                Dim oCat As New ClTo_G.Cls_GetCatalog
                oCat.CID = i_CID
                Dim rsTemp2 As DataTable = oCat.GetCatalog(cnn)
                drC = rsTemp2.Rows(0)
                Ext = drC.Item("Suffix")
                kind = drC.Item("Kind")
                card = drC("Mode")
                gdbh = IIf(IsDBNull(drC("GDBH")), "", drC("GDBH"))
                If Ext.IndexOf("."c) = 0 Then
                    LabFileNO.Text = IIf(IsDBNull(drC("FileNO")), "", drC("FileNO"))
                    LabBiaoSi.Text = IIf(drC("category_no") Is System.DBNull.Value, "", drC("category_no"))
                    LabGDBH.Text = IIf(gdbh = "", "", "归档编号：" & vbLf & "  " & gdbh) '归档编号
                    '判断是否只能阅读文件数据
                    If Not Ext.ToUpper = ".HTM" And Not Ext.ToUpper = ".HTML" Or kind <> 0 Then
                        TDWbxg.Controls.Clear()
                        bSF = False
                    End If
                    '判断是否只能阅读文件数据
                    If kind <> 0 Then
                        TDGhzw.Controls.Clear()
                        TDTymb.Controls.Clear()
                    End If
                Else
                    TDGDBH.Controls.Clear()
                    TDGhzw.Controls.Clear()
                    TDTymb.Controls.Clear()
                    TDWbxg.Controls.Clear()
                    bSF = False
                End If
                '------------------- 判断档案跟文件跟是否是特殊属性页
                If ((card = 50 Or card = 51) And (drC("Suffix") = "#Archive" Or drC("Suffix").ToString.IndexOf("."c) = 0)) Then ' 默认选择路径到档案的CLASS

                Else
                    TRAB.Controls.Clear()
                End If
                If Ext.Substring(0, 1) <> "." Then
                    Button3.Visible = False
                End If

                drC = Nothing

                clRight.ID = i_CID
                clRight.GetRight(cnn)
                '只读权限
                If (card = 51 Or card = 52 Or Ext.IndexOf("Tpls") > 0 Or Not clRight.CanWrite And Not clRight.CanOtherFieldWrite) Then
                    '只读权限
                    CheckBox_Tmp.Disabled = True
                    TDGhzw.Controls.Clear()
                    TDTymb.Controls.Clear()
                    TDWbxg.Controls.Clear()
                    bSF = False
                    TDoftao.Controls.Clear()
                ElseIf clRight.CanWrite And Not clRight.CanOtherFieldWrite Then
                    '可拷贝不可写附加属性特殊权限
                    TDoftao.Controls.Clear()

                    c_PutCID.Attributes.Add("lang", 2)                     '编辑模式

                Else
                    '只有附加属性写权限
                    If (clRight.RightCode And 32768) <> 32768 Then '附加字段标题
                        TDoftao.Controls.Clear()
                    End If
                    '可阅读不可写不可拷贝附加属性特殊权限
                    If Not clRight.CanWrite And clRight.CanOtherFieldWrite Then
                        TDGhzw.Controls.Clear()
                        TDTymb.Controls.Clear()
                        TDWbxg.Controls.Clear()
                        bSF = False
                        c_PutCID.Attributes.Add("lang", 3)
                    Else
                        c_PutCID.Attributes.Add("lang", 6)

                    End If
                End If
            Else
                Exit Sub
            End If
            '------------ 根据配置文件配置情况或优化设置配置情况动态显示
            '特殊的显示方式,示要取到节点ID
            If TableOF.Visible Then                                '属性显示
                sxString.Append("标准属性,附加属性")
            Else
                pdI.CID = i_CID
                pdI.Operation = "GetDisp"
                db_rs = pdI.PropDispInfo(cnn)

                sx_jl = db_rs.Rows(0).Item("SorO")
                Select Case sx_jl \ 10
                    Case 1
                        sxString.Append("标准属性,附加属性")
                        bMJ = True
                    Case Else
                        sxString.Append("属性")
                        bMJ = False
                End Select
            End If

            '------------ 文件、批注、附件、描述四个属性显示情况判断 
            If Ext.IndexOf("#"c) = 0 Then
                kind = 0
            End If

            If kind = 0 Then
                If clRight.CanReadFile Then '判断阅读权限
                    '基础目录(含目录、标识、文件)
                    If (Ext.IndexOf("."c) = 0) Then
                        '文件清单
                        otString.Append(",文件清单")
                        If ClsPub.nUserVer > 2 Then
                            otString.Append(",邮送清单")
                        End If

                    ElseIf Not CheckBox_Tmp.Disabled And Not Ext = "#OTHERFIELDTEMPLATE" AndAlso (clRight.RightCode And 32768) > 0 And gdbh <> "mireMexSearch" Then
                        '如果当前状态是可编辑,允许写附加字段
                        '超文本文件
                        Dim A1 As New HtmlAnchor
                        A1.InnerText = "网页格式文件：  "
                        A1.Attributes.Add("style", "cursor:none;TEXT-DECORATION:NONE;")
                        TDGhzw.Controls.Add(A1)

                        '更换
                        A1 = New HtmlAnchor
                        A1.InnerText = "更换" & "  "
                        A1.HRef = "#"
                        A1.Attributes.Add("onclick", "javascript:fGkzw()")
                        TDGhzw.Controls.Add(A1)

                        A1 = New HtmlAnchor
                        A1.InnerText = "删除" & "  "
                        A1.HRef = "#"
                        A1.Attributes.Add("onclick", "javascript:fDelFile()")
                        TDTymb.Controls.Add(A1)
                        Dim fc As New ClTo_E.Cls_ExistsFileContent
                        fc.CID = i_CID

                        A1 = New HtmlAnchor
                        A1.InnerText = "测试" & "  "
                        A1.Target = "_blank"
                        A1.HRef = "../File/ReadFile.aspx?SV=" & cnn.DataSource & "&DB=" & cnn.Database & "&CID=" & i_CID
                        A1.Attributes.Add("onclick", "window.open('" & A1.HRef & "')")
                        A1.HRef = ""
                        A1.Style.Add("CURSOR", "hand")
                        TDWbxg.Controls.Add(A1)

                        If fc.ExistsFileContent(cnn) = 0 Then
                            TDTymb.Style.Add("display", "none")
                            TDWbxg.Style.Add("display", "none")
                        End If
                    End If
                    otString.Append(",批注清单")
                    If Ext.IndexOf("."c) = 0 Or Ext = "#Archive" Then
                        otString.Append(",借领清单")
                        If clRight.CanBorrow Then
                            otString.Append(",份数清单")
                        End If
                    End If
                End If
                Me.LabName.Text = "基本"

            Else '其他目录
                Select Case kind
                    Case 1
                        LabName.Text = "人员"
                    Case 2
                        LabName.Text = "单位"
                    Case 3
                        LabName.Text = "资产"
                    Case 4
                        LabName.Text = "物品"
                End Select
                If clRight.CanReadFile Then
                    otString.Append(",文件清单")
                    If kind = 4 And clRight.CanBorrow Then
                        otString.Append(",进货记录,领用记录")
                    End If
                    otString.Append(",批注清单,描述")
                    If kind = 2 Then
                        otString.Append(",投资")
                    End If
                    '借阅清单在实际业务中一般不需要，所以不显示
                End If
            End If

            '---------------标签页
            '判断是否需要历史版本
            Dim ClsXTCS As New ClTo_G.Cls_GetSysPara
            ClsXTCS.SysPara = "AutoSaveFileVer" '暂存文件版本号
            Dim strjc As String = UCase(ClsXTCS.GetSysPara(cnn))
            If Ext.IndexOf("#") = 0 And Not Ext = "#OTHERFIELDTEMPLATE" And strjc = "NO" Then

            ElseIf strjc = "YES" And clRight.CanReadFile And Ext.IndexOf(".") = 0 Then
                otString.Append(",历史版本")
            End If
            If clRight.isLeiXinManger Or clRight.CanBorrow Or clRight.Owner = clRight.OperationUid Then 'sldba也要看日志信息
                otString.Append(",日志清单")
            End If

            '判断是否需要统计或搜索条件
            If Ext.IndexOf("#") = 0 And Not Ext = "#OTHERFIELDTEMPLATE" Then
                If gdbh = "mireMexSearch" Then
                    otString.Append(",搜索条件")
                Else
                    otString.Append(",统计")
                End If
            End If
            '添加超文本正文修改
            If bSF = True Then
                sxString.Append(",超文本正文修改")
            End If

            IFRAME_Img.Attributes.Add("src", "ProImage.aspx?ItemID=" & i_CID)

            '标题栏
            '根据目录类别和文件属性判断标签页的显示内容
            sortStr = sxString.ToString.Split(","c)
            For i = 0 To sortStr.Length - 1
                tdTmp = New HtmlTableCell("td")
                tdTmp.Attributes.Add("class", IIf(i = 0, "setSx", "unsetSx"))
                tdTmp.Attributes.Add("onclick", "javascript:setNavSx(this,'tabSx')")
                tdTmp.Attributes.Add("name", "sx")
                aTmp = New HtmlAnchor
                aTmp.Attributes.Add("class", "Anav")
                aTmp.InnerText = sortStr(i)
                tdTmp.Controls.Add(aTmp)
                If sortStr(i) = "超文本正文修改" Then
                    tdTmp.Attributes.Add("id", "navWBXG")
                    '非编辑模式隐藏该图标
                    tdTmp.Attributes.Add("style", "display:none;")
                Else
                    tdTmp.Attributes.Add("id", "navSx_" & CStr(i))
                End If
                If i = 1 And TableOF.Visible AndAlso Not clRight.CanOtherFieldRead Then
                    '附加属性权限控制，附加属性每个卡片都不同
                    tdTmp.Attributes.Item("onclick") = ""
                    tdTmp.Attributes.Add("title", "你没有附加属性阅读权！")
                    tdTmp.Attributes.Add("style", "cursor:default;")
                    tdTmp.Disabled = True
                End If

                Me.TRtitleSx.Controls.Add(tdTmp)

            Next
            '属性
            Dim tbPsx(sortStr.Length - 1) As HtmlGenericControl
            Dim divTmp As New HtmlGenericControl("DIV")
            divTmp.Attributes.Add("ID", "tabSx")
            Me.TDsxmain.Controls.Add(divTmp)
            For i = 0 To sortStr.Length - 1
                tbPsx(i) = New HtmlGenericControl("DIV")
                tbPsx(i).Attributes.Add("class", IIf(i = 0, "disSx", "undisSx"))
                tbPsx(i).Attributes.Add("name", "f")
                tbPsx(i).Attributes.Add("style", "width:720px;")
                divTmp.Controls.Add(tbPsx(i))
            Next

            divTmp = New HtmlGenericControl("DIV")
            divTmp.Attributes.Add("id", "DVbz")
            divTmp.Attributes.Add("style", "width:720px;")
            TDdv.Controls.Add(divTmp)
            Dim ifm As New HtmlGenericControl("IFRAME")
            ifm.Attributes.Add("id", "IFRAME_7")
            ifm.Attributes.Add("frameborder", "no")
            ifm.Attributes.Add("scrolling", "no")
            ifm.Attributes.Add("frameborder", "0")
            ifm.Attributes.Add("style", "padding-left:20px;width:700px;")
            divTmp.Controls.Add(ifm)

            If TableOF.Visible Then    '属性显示
                ifm.Attributes.Add("src", "Card_T" & MjType(kind) & ".aspx?ItemID=" & i_CID)
            ElseIf Not bMJ Then '目录切割点
                ifm.Attributes.Add("src", "Card_TZH.aspx?ItemID=" & i_CID & "&Iframe=" & "IFRAME_7")
            Else
                ifm.Attributes.Add("src", "Card_TZH.aspx?ItemID=" & i_CID & "&Ty=1" & "&Iframe=" & "IFRAME_7")
            End If
            tbPsx(0).Controls.Add(Me.TableBZ)

            '正文
            If bSF = True Then
                ifm = New HtmlGenericControl("IFRAME")
                divTmp.Controls.Add(ifm)
                ifm.Attributes.Add("id", "IFRAME_9")
                ifm.Attributes.Add("class", "frameMB")
                ifm.Attributes.Add("frameborder", "no")
                ifm.Attributes.Add("scrolling", "no")
                ifm.Attributes.Add("lang", "Card_ZW.aspx?CID=" & i_CID)
                tbPsx(sortStr.Length - 1).Controls.Add(ifm)

            End If

            '附加属性
            If TableOF.Visible = True Or bMJ = True Then
                ifm = New HtmlGenericControl("IFRAME")
                ifm.Attributes.Add("id", "IFRAME_8")
                ifm.Attributes.Add("frameborder", "no")

                If TableOF.Visible Then  '说明是附加属性
                    ifm.Attributes.Add("style", "margin-left:40px;width:90%;height:387px;")
                    TableOF.FindControl("TDOf").Controls.Add(ifm)

                    ifm.Attributes.Add("lang", "Card_OF.aspx?CID=" & i_CID & "&RIG=" & ((clRight.RightCode And 32768) > 0)) '附加属性
                    tbPsx(1).Controls.Add(Me.TableOF) '添加附加属性表格
                ElseIf bMJ = True Then
                    ifm.Attributes.Add("style", "margin-left:40px;width:94%;")
                    ifm.Attributes.Add("scrolling", "no")
                    ifm.Attributes.Add("lang", "Card_TZH.aspx?ItemID=" & i_CID & "&" & "Ty=2" & "&Iframe=" & "IFRAME_8")
                    tbPsx(1).Controls.Add(ifm)
                End If

            End If
            '其他
            ot = otString.ToString.Split(","c)
            ot_jl = CShort(ot.Length)
            If ot(0) = "" Then
                For i = 0 To ot_jl - 2
                    ot(i) = ot(i + 1)
                Next
                ot_jl = ot_jl - 1
            End If

            For i = 0 To ot_jl - 1
                tdTmp = New HtmlTableCell("td")
                tdTmp.Attributes.Add("class", IIf(i = 0, "set", "unset"))
                tdTmp.Attributes.Add("onclick", "javascript:setNavOt(this,'tabOt')")
                tdTmp.Attributes.Add("id", "navOt_" & CStr(i))
                tdTmp.Attributes.Add("name", "ot")
                aTmp = New HtmlAnchor
                aTmp.Attributes.Add("class", "Anav")
                aTmp.InnerText = ot(i)
                tdTmp.Controls.Add(aTmp)
                Me.TRtitleOt.Controls.Add(tdTmp)
            Next

            Dim tbPot(ot_jl - 1) As HtmlGenericControl
            divTmp = New HtmlGenericControl("DIV")
            divTmp.Attributes.Add("ID", "tabOt")

            For i = 0 To ot_jl - 1
                tbPot(i) = New HtmlGenericControl("DIV")
                tbPot(i).Attributes.Add("class", IIf(i = 0, "dis", "undis"))
                tbPot(i).Attributes.Add("name", "f")
                divTmp.Controls.Add(tbPot(i))
                Me.TDotmain.Controls.Add(divTmp)
            Next

            For i = 0 To ot_jl - 1
                ifm = New HtmlGenericControl("IFRAME")
                ifm.Attributes.Add("id", "IFRAME_" & CStr(i))
                ifm.Attributes.Add("frameborder", "no")
                ifm.Attributes.Add("style", "width:100%;height:385px;")
                If ot(i) = "借领清单" Then
                    ifm.Attributes.Add("name", "IFRAME_jyqd")
                End If
                If ot(i) = "文件清单" Then
                    ifm.Attributes.Add("name", "IFRAME_wjqd") '添加文件清单名
                End If

                If ot(i) = "统计" Then '搜索显示
                    ifm.Attributes.Add("lang", "Card_OX.aspx?CID=" & i_CID)
                ElseIf ot(i) = "搜索条件" Then
                    ifm.Attributes.Add("lang", "Card_OS.aspx?CID=" & i_CID & "&DB=" & ClsPub.DB & "&RIG=" & Not CheckBox_Tmp.Disabled)
                ElseIf ot(i) = "历史版本" Then
                    ifm.Attributes.Add("lang", "Card_OT.aspx?CID=" & i_CID & "&Card=" & "lswj" & "&RIG=" & clRight.CanDelFile)
                    ifm.Attributes.Add("name", "IFRAME_lsbb")
                ElseIf ot(i) = "投资" Then
                    ifm.Attributes.Add("lang", "Card_OT.aspx?CID=" & i_CID & "&Card=" & "tz" & "&RIG=" & clRight.CanDelFile)
                Else
                    If i = 0 Then
                        ifm.Attributes.Add("src", "Card_O" & IIf(ot(i) = "描述", "W", "T") & ".aspx?CID=" & i_CID & "&Card=" & IIf(ot(i) = "描述", kind, GetPNtype(ot(i))) & "&RIG=" & Not CheckBox_Tmp.Disabled)
                    Else
                        ifm.Attributes.Add("lang", "Card_O" & IIf(ot(i) = "描述", "W", "T") & ".aspx?CID=" & i_CID & "&Card=" & IIf(ot(i) = "描述", kind, GetPNtype(ot(i))) & "&RIG=" & Not CheckBox_Tmp.Disabled)
                    End If
                End If
                ifm.Attributes.Add("scrolling", "no")
                tbPot(i).Controls.Add(ifm)
            Next

        End If

    End Sub
    ''' <summary>
    ''' 将中文的属性转化成英文
    ''' </summary>
    ''' <param name="ProName">中文的属性名称</param>
    ''' <returns>英文的属性名称</returns>
    Private Function GetPNtype(ByRef ProName As String) As String
        Dim ChiEng As String
        Select Case ProName
            Case "文件清单"
                ChiEng = "wjqd"
            Case "邮送清单"
                ChiEng = "ysqd"
            Case "批注清单"
                ChiEng = "pzqd"
            Case "借领清单"
                ChiEng = "jyqd"
            Case "份数清单"
                ChiEng = "fsqd"
            Case "日志清单"
                ChiEng = "rzqd"
            Case "进货记录"
                ChiEng = "jkjl"
            Case "领用记录"
                ChiEng = "lrjl"
            Case Else
                ChiEng = ""
        End Select
        Return ChiEng
    End Function


    Function LastCatalog() As Int64
        Dim db As New GARRAVEX.Catalog.CatalogBase
        Dim folderC As DataTable
        Dim CurCatalog As DataTable = db.GetCatalog(CLng(c_PutCID.Value))
        If IsDBNull(CurCatalog.Rows(0).Item("PID")) Then
            Return -2    '根目录（-2）
        End If
        Dim PID As Int64 = CurCatalog.Rows(0).Item("PID")
        folderC = db.OpenCategory(PID, -888, "")
        For Each row As DataRow In folderC.Rows
            If CLng(row.Item("ID")) = CLng(c_PutCID.Value) Then
                Dim rowIndex As Integer = folderC.Rows.IndexOf(row)
                If rowIndex - 1 >= 0 Then
                    Return CLng(folderC.Rows(rowIndex - 1).Item("ID"))
                Else
                    Return -1
                End If
            End If
        Next
        Return 0
    End Function
    Function NextCatalog() As Int64

        Dim db As New GARRAVEX.Catalog.CatalogBase
        Dim folderC As DataTable
        Dim CurCatalog As DataTable = db.GetCatalog(CLng(c_PutCID.Value))
        If IsDBNull(CurCatalog.Rows(0).Item("PID")) Then
            Return -2    '根目录（-2）
        End If
        Dim PID As Int64 = CurCatalog.Rows(0).Item("PID")
        folderC = db.OpenCategory(PID, -888, "")
        For Each row As DataRow In folderC.Rows
            If CLng(row.Item("ID")) = CLng(c_PutCID.Value) Then
                Dim rowIndex As Integer = folderC.Rows.IndexOf(row)
                If folderC.Rows.Count > rowIndex + 1 Then
                    Return CLng(folderC.Rows.Item(rowIndex + 1).Item("ID"))
                Else
                    Return -1
                End If
            End If
        Next
        Return 0
    End Function

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim CID As Int64 = LastCatalog()
        If CID > 0 Then
            Response.Redirect("mireMexCards.aspx?ItemID=" & CID)
        End If

    End Sub

    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim CID As Int64 = NextCatalog()
        If CID > 0 Then
            Response.Redirect("mireMexCards.aspx?ItemID=" & NextCatalog())
        End If
    End Sub

    Protected Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim NewCID As Int64 = AddNewFile(CLng(c_PutCID.Value)) '新建方法
        Response.Redirect("mireMexCards.aspx?ItemID=" & NewCID & "&IsTL=" & 3) '编辑方式为文件添加方式
    End Sub
    ''' <summary>
    ''' 为目录添加文件，仿文件右键添加文件
    ''' </summary>
    ''' <param name="Id">目录ID</param>
    ''' <returns >文件ID</returns>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function AddNewFile(ByVal Id As Int64) As Int64
        '添加新文件
        Dim ddb As New GARRAVEX.Catalog.CatalogBase
        Dim NewFile As New GARRAVEX.Catalog.AddFile
        Dim dbr As DataTable = ddb.GetCatalog(Id)
        If IsDBNull(dbr.Rows(0).Item("PID")) Then
            Return -2
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Author")) Then
            NewFile.Catalog.Author = dbr.Rows(0).Item("Author")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("BGQX")) Then
            NewFile.Catalog.BGQX = dbr.Rows(0).Item("BGQX")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Description")) Then
            NewFile.Catalog.Description = dbr.Rows(0).Item("Description")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Emergency")) Then
            NewFile.Catalog.Emergency = dbr.Rows(0).Item("Emergency")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("FileDate")) Then
            NewFile.Catalog.FileDate = dbr.Rows(0).Item("FileDate")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("FLH")) Then
            NewFile.Catalog.FLH = dbr.Rows(0).Item("FLH")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("GeogID")) Then
            NewFile.Catalog.GeogID = dbr.Rows(0).Item("GeogID")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Kind")) Then
            NewFile.Catalog.Kind = dbr.Rows(0).Item("Kind")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("MjID")) Then
            NewFile.Catalog.MjID = dbr.Rows(0).Item("MjID")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Mode")) Then
            NewFile.Catalog.Mode = dbr.Rows(0).Item("Mode") '50 档案、51 收集，52浏览 (模板的标识
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Pages")) Then
            NewFile.Catalog.Pages = dbr.Rows(0).Item("Pages")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Quantity")) Then
            NewFile.Catalog.Quantity = dbr.Rows(0).Item("Quantity")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("QZH")) Then
            NewFile.Catalog.QZH = dbr.Rows(0).Item("QZH")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Rela")) Then
            NewFile.Catalog.Rela = dbr.Rows(0).Item("Rela")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("State")) Then
            NewFile.Catalog.State = dbr.Rows(0).Item("State")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Subject")) Then
            NewFile.Catalog.Subject = dbr.Rows(0).Item("subject") & "[新建文件]"
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Suffix")) Then
            NewFile.Catalog.Suffix = dbr.Rows(0).Item("Suffix")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Tag")) Then
            NewFile.Catalog.Tag = dbr.Rows(0).Item("Tag")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("Tier")) Then
            NewFile.Catalog.Tier = dbr.Rows(0).Item("Tier")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("pid")) Then
            NewFile.Catalog.ToFolderID = dbr.Rows(0).Item("pid")
        End If
        If Not IsDBNull(dbr.Rows(0).Item("ZTC")) Then
            NewFile.Catalog.ZTC = dbr.Rows(0).Item("ZTC")
        End If
        Return NewFile.Add_Catalog()
    End Function

End Class
