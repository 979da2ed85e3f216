Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_D
Imports ZaltaTro.ClTo_A
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_B
Imports ZaltaTro
Imports ZaltaTro.ClTo_O
Imports ZaltaTro.ClTo_P
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports GARRAVEX

''' <summary>
''' The page reads CID and Card from the query string and, for each Card value, chooses its column
''' captions, data fields and widths, loads one DataTable into db_rs and adds toolbar anchors. The
''' hidden PSeq field carries commands back on postback: a positive number deletes a row,
''' "Ret&amp;id" returns a borrowed copy, "Add&amp;n" adds copies, and "Into&amp;id" opens a
''' directory. AddLink then fills the cells that BoundColumns cannot render.
''' </summary>
Public Class Property_Card_OT
    Inherits System.Web.UI.Page
    Protected WithEvents DGrid As System.Web.UI.WebControls.DataGrid
    Protected WithEvents PagesControl As PropertyTest_PagesControl
    Protected WithEvents TDPress As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents PSeq As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents DIVinput As System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Item id from the query string; every loader, rights check and generated link is keyed on it.
    ''' </summary>
    Private CID As Long
    ''' <summary>
    ''' Selects the Select Case branch in both Page_Load and AddLink, so any new card needs a branch
    ''' in each.
    ''' </summary>
    Private Card As String
    ''' <summary>
    ''' Write flag. It stays False unless the query string supplies RIG and the user's rights also
    ''' allow writing.
    ''' </summary>
    Private RIG As Boolean

    Private clPub As New ClsPub
    ''' <summary>
    ''' Rows for the current card. Page_Load pads the table with blank rows before binding, so only
    ''' the first db_count rows are real.
    ''' </summary>
    Private db_rs As DataTable
    ''' <summary>
    ''' Real row count, taken before padding. AddLink stops here so the blank filler rows get no
    ''' links.
    ''' </summary>
    Private db_count As Int16
    ''' <summary>
    ''' Scratch anchor reused for every generated link. Whatever anchor a card branch leaves in it
    ''' at the end of the Select goes into the toolbar cell.
    ''' </summary>
    Private tNa As System.Web.UI.HtmlControls.HtmlAnchor
    ''' <summary>
    ''' Rights object. It is loaded again inside several card branches, and AddLink reads the last
    ''' one loaded.
    ''' </summary>
    Private Grt As Cls_GetRight
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Private cnn As SqlClient.SqlConnection
    Private IcoCreat As New GARRAVEX.ICO.GetCreat

    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    ''' <summary>
    ''' Runs on every request, postbacks included. The grid columns, data and links are rebuilt from
    ''' scratch each time, so nothing depends on view state for them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        cnn = clPub.cnQuatatix '取sloa的连接()
        CID = Request.QueryString("CID")
        Card = Request.QueryString("Card")
        ' When RIG is absent the flag keeps its default of False. Write-only toolbar links such as
        ' adding copies or stock movements then stay hidden.
        If Not Request.QueryString("RIG") Is Nothing Then
            RIG = Request.QueryString("RIG")
            Grt = New Cls_GetRight
            Grt.ID = CID
            Grt.GetRight(cnn)                    '查询串的RIG只能收窄：可写与否按当前用户的权限取，如属性页所取
            RIG = RIG AndAlso (Grt.CanWrite Or Grt.CanOtherFieldWrite)
        End If

        ' Parallel arrays: index i of colName, colKey and Widths describe the same grid column.
        ' All three must have the same length, or the column loop below goes out of range.
        Dim colName(), colKey(), Widths() As String
        colName = Nothing : colKey = Nothing : Widths = Nothing
        Select Case Card
            Case "wjqd"
                Grt = New Cls_GetRight
                Grt.ID = CID
                Grt.GetRight(cnn)
                ' Val returns 0 for an empty field and for prefixed commands such as "Ret&5", so
                ' only a plain positive number triggers a delete, and only for users with
                ' CanWrite.
                If Val(PSeq.Value) > 0 AndAlso Grt.CanWrite Then
                    SetPageNoCache()                                       '不允许缓存这个页面
                    Dim DelFile_Ext_No As New Cls_DelFile_Ext_No          'ClTo_D
                    DelFile_Ext_No.CID = CID
                    DelFile_Ext_No.Sequence = Val(PSeq.Value)
                    DelFile_Ext_No.DelFile_Ext_No(cnn)
                End If

                colName = New String() {"", "顺序", "题名", "日期", "", "", ""}
                colKey = New String() {"", "Sequence", "", "FileDate", "", "", ""}
                Widths = New String() {"1%", "5%", "60%", "15%", "10%", "10%", "0%"}
                Dim getFileList As New Cls_GetFileList        'ClTo_G，取文件清单类
                getFileList.CID = CID
                db_rs = getFileList.GetFileList(cnn)
                If db_rs IsNot Nothing Then
                    Dim getKind As New Cls_GetKind
                    getKind.CID = CID
                    ' Both sides of And are evaluated, so GetKind runs even when the list is
                    ' empty. When it reports a positive value, a first row with Sequence 0 is
                    ' removed, so the row AddLink would caption 正文 is not listed.
                    If db_rs.Rows.Count > 0 And getKind.GetKind(cnn) > 0 Then
                        If db_rs.Rows(0)("Sequence") = 0 Then
                            db_rs.Rows.Remove(db_rs.Rows(0))
                            db_rs.AcceptChanges()
                        End If
                    End If
                End If

                Grt = New Cls_GetRight
                Grt.ID = CID
                Grt.GetRight(cnn)                    '取权限
                ' The add-attachment anchor needs the narrowed RIG flag or either the new-file or
                ' borrow right.
                If RIG Or Grt.CanNewFile Or Grt.CanBorrow Then
                    tNa = New HtmlControls.HtmlAnchor
                    tNa.InnerText = "[增加附件]"
                    tNa.HRef = "javascript:fGhzw('../File/Append_Attach.aspx?TypeX=File&ItemID=" & CID & "',460,230)"
                    ' With ActiveX available, the first anchor is added to the toolbar here and
                    ' tNa is reused for the multi-select anchor. The common code after the Select
                    ' adds that second anchor.
                    If ClsPub.HasActiveX Then
                        tNa.Attributes.Add("class", "btn")
                        TDPress.Controls.Add(tNa)
                        tNa = New HtmlControls.HtmlAnchor
                        tNa.InnerText = "◆"
                        tNa.Title = "多选添加…"
                        tNa.HRef = "javascript:inputf('" & ClsPub.SV & "','" & ClsPub.DB & "','" & _
                                   ClsPub.OperationUid & "','" & ClsPub.Password & "'," & CID & ")"
                        ' Shrinking columns 2, 4 and 5 frees room for column 6. That column
                        ' changes from 0%, which hides it, to 8%, so the edit links AddLink puts
                        ' there become visible; the widths now total 1+5+50+15+8+8+8 = 95%.
                        Widths(2) = "50%" : Widths(4) = "8%" : Widths(5) = "8%" : Widths(6) = "8%"
                    End If
                End If
            Case "ysqd"
                colName = New String() {"", "批次", "顺序", "程序", "经办人", "发送时间", "邮送地址", "回复时间", ""}
                colKey = New String() {"", "batch", "Sequence", "Process", "Receiver", "Mailtotime", "Address", "Re_time", ""}
                Widths = New String() {"1%", "5%", "5%", "5%", "10%", "15%", "30%", "15%", "15%"}
                Dim getMailTo As New Cls_GetMailTo
                getMailTo.CID = CID
                db_rs = getMailTo.GetMailTo(cnn)
                tNa = New HtmlControls.HtmlAnchor
                tNa.InnerText = "[新建流程邮件]"
                tNa.Target = "_blank"
                ' The real target is moved into onclick as a window.open call and HRef is then
                ' cleared. Clicking runs the script instead of navigating the frame; the cursor
                ' and hover colours make the anchor still look like a link.
                tNa.HRef = "../ProcessMail/MailStart.aspx?type=NewMail&SV=" & ClsPub.SV & "&DB=" & ClsPub.DB & "&CID=" & CID
                tNa.Attributes.Add("onclick", "window.open('" & tNa.HRef & "')")
                tNa.HRef = ""
                tNa.Style.Add("CURSOR", "hand")                   '鼠标变形
                tNa.Attributes.Add("onmouseover", "this.style.color='red'")
                tNa.Attributes.Add("onmouseout", "this.style.color='#023C7C'")
            Case "pzqd"
                colName = New String() {"", "批注时间", "职能", "批注人", "地址", "描述", ""}
                colKey = New String() {"", "Time", "Process", "Author", "Address", "Description", ""}
                Widths = New String() {"1%", "20%", "10%", "15%", "20%", "20%", "15%"}
                Dim getDaybook As New Cls_GetDaybook
                getDaybook.CID = CID
                getDaybook.NotMail = "NotMail"
                db_rs = getDaybook.GetDayBook(cnn)
                tNa = New HtmlControls.HtmlAnchor
                tNa.InnerText = "[添加批注]"
                tNa.HRef = "javascript:fGhzw('Card_ZW.aspx?CID=" & CID & "&TAB=daybookfiles',700,460)"
            Case "jyqd"
                colName = New String() {"", "顺序", "方式", "借领人", "经办人", "批准人", "借领人地址", "借领时间", "归还时间", "归还经办人"}
                colKey = New String() {"", "Sequence", "Mode", "Borrower", "Bo_Officer", "Ratifier", "Address", "Bo_Time", "Re_Time", "Re_Officer"}
                Widths = New String() {"1%", "5%", "10%", "10%", "10%", "8%", "13%", "10%", "10%", "12%"}
                Dim getBorrow As New Cls_GetBorrow
                getBorrow.CID = CID
                db_rs = getBorrow.GetBorrow(cnn)
                tNa = New HtmlControls.HtmlAnchor
                tNa.InnerText = "[打印借阅清单]"
                tNa.HRef = "#"
                ' Both print anchors open the same page, and only the Type parameter, JY or FF,
                ' differs.
                tNa.Attributes.Add("onclick", "window.open('Card_jyqd_print.aspx?CID=" & CID & "&Type=JY')")
                tNa.Attributes.Add("class", "btn")
                TDPress.Controls.Add(tNa)
                tNa = New HtmlControls.HtmlAnchor
                tNa.InnerText = "[打印发放清单]"
                tNa.HRef = "#"
                tNa.Attributes.Add("onclick", "window.open('Card_jyqd_print.aspx?CID=" & CID & "&Type=FF')")
                TDPress.Controls.Add(tNa)
            Case "fsqd"
                colName = New String() {"", "顺序", "状态", "借领人", "借阅次数", "描述", "", ""}
                colKey = New String() {"", "Sequence", "State", "Borrower", "Frequency", "Description", "", ""}
                Widths = New String() {"1%", "5%", "5%", "10%", "8%", "32%", "10%", "10%"}
                '此处判断是归还过来，执行还阅
                If PSeq.Value <> "" AndAlso PSeq.Value.IndexOf("Ret") = 0 Then
                    Dim BorrowOff As New Cls_BorrowOff
                    BorrowOff.CID = CID
                    BorrowOff.BorrowID = PSeq.Value.Split("&")(1)
                    BorrowOff.BorrowOff(cnn)

                    ' After the return, prompts whose description is "Promint3=<borrowid>" are
                    ' looked up. Each one found is updated again with Action "OK" and Status 9,
                    ' one call per row ID.
                    Dim promptInfo As New Cls_PromptInfo
                    promptInfo.Action = "GETSQL" '直接用sql语句
                    promptInfo.CID = CID
                    promptInfo.Decription = "Promint3=" & BorrowOff.BorrowID
                    promptInfo.StartTime = Now
                    promptInfo.EndTime = Now
                    promptInfo.PromCHR1 = "" : promptInfo.PromCHR2 = "" : promptInfo.PromCHR3 = ""
                    db_rs = promptInfo.PromptInfo(cnn)
                    If db_rs.Rows.Count > 0 Then
                        promptInfo.Action = "OK"  '删除提示
                        promptInfo.Status = 9
                        For i As Int16 = 0 To db_rs.Rows.Count - 1
                            promptInfo.ID = db_rs.Rows(i)("ID")
                            promptInfo.PromptInfo(cnn)
                        Next
                    End If

                    ' Runs script in the browser that clears the src of a frame element next to
                    ' this page's container.
                    Response.Write("<Script>window.frameElement.parentElement.previousSibling.firstChild.src=''</Script>")
                End If
                Dim getPapers As New Cls_GetPapers '借阅、发放合并
                getPapers.CID = CID
                ' db_rs is reloaded here, so the prompt rows fetched above never reach the grid.
                db_rs = getPapers.GetPapers(cnn)
                If RIG Then
                    tNa = New HtmlControls.HtmlAnchor
                    tNa.InnerText = "[增加份数]"
                    tNa.HRef = "javascript:fGhzw('Addpa')"
                    ' "Add&n" asks for n more copies. The String plus Integer expression adds
                    ' numerically, so with "Add&3" and 5 existing copies Quantity is 8; the list
                    ' is then fetched again so the grid shows the new total.
                    If PSeq.Value <> "" AndAlso PSeq.Value.IndexOf("Add") = 0 Then
                        Dim addPaper As New Cls_AddPaper
                        addPaper.CID = CID
                        addPaper.Quantity = PSeq.Value.Split("&")(1) + db_rs.Rows.Count
                        addPaper.AddPaper(cnn)
                        db_rs = getPapers.GetPapers(cnn)
                    End If
                End If

            Case "rzqd"
                colName = New String() {"", "操作", "操作人", "时间", "描述"}
                colKey = New String() {"", "Operation", "UpdateUser", "UpdateTime", "Description"}
                Widths = New String() {"1%", "20%", "20%", "20%", "40%"}
                Dim GetHistory As New Cls_GetHistory
                GetHistory.CID = CID
                db_rs = GetHistory.GetHistory(cnn)
            Case "jkjl"
                colName = New String() {"", "经办人", "进货日期", "进货数量", "备注"}
                colKey = New String() {"", "officer", "indate", "quantity", "Description"}
                Widths = New String() {"1%", "15%", "20%", "15%", "50%"}
                Dim getGoodsIn As New Cls_GetGoodsIn
                getGoodsIn.CID = CID
                db_rs = getGoodsIn.GetGoodsIn(cnn)
                If RIG Then
                    tNa = New HtmlControls.HtmlAnchor
                    tNa.InnerText = "[进货]"
                    tNa.HRef = "javascript:fGhzw('GoodInOut.aspx?CID=" & CID & "&Card=JK',320,310)"
                End If
            Case "lrjl"
                colName = New String() {"", "领用人", "领用日期", "领用数量", "经办人", "备注"}
                colKey = New String() {"", "goodsuser", "outdate", "quantity", "officer", "Description"}
                Widths = New String() {"1%", "15%", "20%", "15%", "15%", "35%"}
                Dim getGoodsOut As New Cls_GetGoodsOut
                getGoodsOut.CID = CID
                db_rs = getGoodsOut.GetGoodsOut(cnn)
                If RIG Then
                    tNa = New HtmlControls.HtmlAnchor
                    tNa.InnerText = "[领用]"
                    tNa.HRef = "javascript:fGhzw('GoodInOut.aspx?CID=" & CID & "&Card=LR',320,310)"
                End If
            Case "zwmb"
                colName = New String() {"主题", "后缀", "大小(Byte)", ""}
                colKey = New String() {"", "suffix", "size", ""}
                Widths = New String() {"60%", "8%", "15%", "17%"}
                Dim openCategory As New Cls_OpenCategory
                ' zwmb browses a directory tree: an empty PSeq shows the item's own directory, and
                ' "Into&id" shows directory id. PSeq is not cleared for this card, so the
                ' directory being browsed survives paging postbacks.
                If PSeq.Value <> "" Then
                    If PSeq.Value.IndexOf("Into") = 0 Then
                        openCategory.CID = PSeq.Value.Split("&")(1)
                    End If
                Else
                    openCategory.CID = CID
                End If
                db_rs = openCategory.OpenCategory(cnn)
                ' In any directory other than the starting one, a synthetic first row is inserted.
                ' Its ID is the parent directory's PID and its Suffix is "^", which AddLink turns
                ' into the "return to parent" link.
                If openCategory.CID <> CID Then
                    db_rs.Rows.InsertAt(db_rs.NewRow, 0)
                    clPub.Gca.CID = openCategory.CID
                    db_rs.Rows(0)("ID") = clPub.Gca.GetCatalog(cnn).Rows(0)("PID")
                    db_rs.Rows(0)("Subject") = "上层目录..." : db_rs.Rows(0)("Suffix") = "^"
                End If
            Case "lswj"
                Grt = New Cls_GetRight
                Grt.ID = CID
                Grt.GetRight(cnn)
                ' Deleting a version needs bit 1024 or bit 2048 of RightCode. For example, a
                ' RightCode of 3072 has both bits set and a RightCode of 512 has neither. AddLink
                ' applies the same test before showing the delete link.
                If Val(PSeq.Value) > 0 AndAlso ((Grt.RightCode And 1024) > 0 Or (Grt.RightCode And 2048) > 0) Then
                    SetPageNoCache()                                       '不允许缓存这个页面
                    Dim DelFileVers As New Cls_DelFileVers
                    DelFileVers.ID = Val(PSeq.Value)
                    DelFileVers.DelFileVers(cnn)
                End If

                colName = New String() {"主题", "责任者", "文件日期", "加入时间", ""}
                colKey = New String() {"Subject", "Author", "FileDate", "UpdateTime", ""}
                Widths = New String() {"45%", "19%", "15%", "15%", "6%"}
                Dim getFileVers As New Cls_GetFileVers
                getFileVers.CID = CID
                db_rs = getFileVers.GetFileVers(cnn)
            Case "tz"
                Dim sys As New GARRAVEX.System.GetQuatatix_Sys
                Dim cls As New Cls_DwtzFCName            '投资栏目设置表
                ' The column set comes from a settings table whose ID is a system parameter. Each
                ' row supplies a caption (FCName) and a data field (FName).
                cls.ID = CInt(sys.GetSysPara(clPub.dbcon.ServerName, clPub.dbcon.DatabaseName, "DwTzFNameTWid"))
                Dim tb As DataTable = cls.DwtzFCName(cnn)

                cnn.Close()
                ' cou is the last index, so the arrays get cou+1 slots and each column gets an
                ' equal share. For example, 4 settings rows give cou = 3 and 100 / 4 = "25%" per
                ' column.
                Dim cou = tb.Rows.Count - 1
                Dim na(cou), ke(cou), Wi(cou) As String '20091030----数组赋长度
                For i As Int16 = 0 To cou
                    na(i) = tb.Rows(i)("FCName")
                    ke(i) = tb.Rows(i)("FName")
                    Wi(i) = 100 / (cou + 1) & "%"
                Next
                colName = na : colKey = ke : Widths = Wi

                Dim Opt As New GARRAVEX.UserConn.UserConn                     '--获取用户ID，操作密码
                Dim get_Tz As New Cls_DwtzInfo
                get_Tz.CID = CID
                get_Tz.TzDate = Now.Date
                get_Tz.OperationUid = Opt.UserUID
                get_Tz.Password = Opt.UserPsw                            '---------02.10.23加
                get_Tz.Operation = "GetCID"                                    ''20100114无后缀了,一行多添加了，所以用这个获取
                db_rs = get_Tz.DwtzInfo(cnn)
                If db_rs IsNot Nothing AndAlso db_rs.Rows.Count > 0 Then
                    ' As in the wjqd branch, a first row whose Seq is 0 is dropped before display.
                    If db_rs.Rows(0)("Seq") = 0 Then
                        db_rs.Rows.Remove(db_rs.Rows(0))
                        db_rs.AcceptChanges()
                    End If
                End If

        End Select
        ' The input area is only shown for the fsqd card.
        If Card <> "fsqd" Then DIVinput.Visible = False
        ' Clearing PSeq stops a delete, return or add command from running again on the next
        ' postback. zwmb keeps it because it holds the directory being browsed.
        If Card <> "zwmb" Then PSeq.Value = ""
        '----生成查询内容
        If Not tNa Is Nothing Then
            tNa.Attributes.Add("class", "btn")
            TDPress.Controls.Add(tNa)

        End If
        '----生成查询内容
        '-------------生成标题--------
        Dim Dg As DataGrid = DGrid
        Dim Boun As System.Web.UI.WebControls.BoundColumn

        If Not colName Is Nothing Then
            For i As Int16 = 0 To colName.Length - 1
                Boun = New System.Web.UI.WebControls.BoundColumn
                Boun.HeaderText = colName(i)
                Boun.DataField = colKey(i)
                Boun.ItemStyle.Width = New Unit(Widths(i))
                ' A width of "0%" keeps the column in the grid but hides it, so cell indexes used
                ' in AddLink stay fixed.
                If Widths(i) = "0%" Then Boun.Visible = False
                ' Only these three field names get the short-date format string; other date
                ' columns show the raw value or are formatted in AddLink.
                If colKey(i) = "Bo_Time" Or colKey(i) = "Re_Time" Or colKey(i) = "TzDate" Then Boun.DataFormatString = "{0:d}"
                Dg.Columns.Add(Boun)
            Next
        End If
        '-------------生成标题--------
        '---------生成内容---------
        If Not db_rs Is Nothing Then
            db_count = db_rs.Rows.Count
            ' The table is padded to a multiple of ten so every grid page shows ten rows. For
            ' example, 23 rows leave a remainder of 3 and get 7 blanks (30 in total), 20 rows get
            ' none, and an empty table gets ten.
            Dim nullRows As Int16 = db_count Mod 10
            If nullRows <> 0 Or db_count = 0 Then          '填空行,保持每页10条记录
                nullRows = 10 - nullRows
                For i As Int16 = 0 To nullRows - 1
                    db_rs.Rows.Add(db_rs.NewRow)
                Next
            End If
            Dg.DataSource = New DataView(db_rs)
            ' The page index is saved before DataBind and restored only while it is still below
            ' PageCount, so a shorter list does not leave the grid on a page that no longer
            ' exists.
            Dim CurrentIndex As Int16 = CType(Dg.CurrentPageIndex, Int16) '分页
            Dg.DataBind()
            If CurrentIndex < Dg.PageCount Then Dg.CurrentPageIndex = CurrentIndex

            ' The pager is given the real count, not the padded one.
            PagesControl.RowCount = db_count               '给自定义分页控件设置属性
            SetPageNoCache()
            ' AddLink runs after DataBind because it writes into DGrid.Items, which exist only
            ' once the grid is bound.
            AddLink()
        End If

        'Do Not use the "If Not Is Postback then" to call the setproperty
        PagesControl.PageIndex = 0                         '给自定义分页控件设置属性
        PagesControl.PageSize = 10
        'specify the function name("Gotopage") of the control to be called 
        PagesControl.GotoPage = AddressOf Me.MygotoPage
        '---------生成内容---------
    End Sub
    'Currentpageindex(start with 0):number of current page
    Sub MygotoPage(ByVal Index As Integer)
        '指出currentpageindex:当前页数(从0开始)
        SetPageNoCache()
        ' Rebinding uses the DataView and columns Page_Load built earlier in the same request. The
        ' links are then added again for the new page.
        DGrid.CurrentPageIndex = Index
        DGrid.DataBind()
        AddLink()
    End Sub
    ''' <summary>
    ''' Decorates only the rows on the current page. Sequence indexes db_rs from
    ''' CurrentPageIndex*10, and Itm indexes the grid item on the page, stopping at ten items or
    ''' db_count, whichever comes first.
    ''' </summary>
    Private Sub AddLink()
        '1：通过分页，2：初次加入数据
        Dim Sequence As Int16
        Dim Itm As Int16 = 0
        Select Case Card
            Case "wjqd"
                ' With 23 real rows: page index 1 covers rows 10 to 19 and exits when Itm reaches
                ' 10. Page index 2 covers rows 20 to 22, so items 3 to 9 are the blank padding
                ' rows and get nothing.
                For Sequence = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(Itm)
                        .Cells(2).Style.Add("word-break", "break-all")
                        Dim ima As New HtmlControls.HtmlImage

                        ima.Height = 16 : ima.Width = 16
                        ima.Src = IcoCreat.GetSufImgPath(db_rs.Rows(Sequence)("Suffix"), 0, 0, 0, 0, 16, False)
                        .Cells(2).Controls.Add(ima)

                        ' Long subjects are cut to 40 characters with an ellipsis, while the title
                        ' keeps the full text for the tooltip.
                        Dim FullSubject As String = db_rs.Rows(Sequence)("Subject") : Dim Text1 As String = Left(FullSubject, 40)
                        If FullSubject <> Text1 Then Text1 = Text1 & "……"
                        tNa = New HtmlControls.HtmlAnchor
                        tNa.InnerText = Text1 & db_rs.Rows(Sequence)("Suffix").ToString.ToLower
                        tNa.Title = FullSubject
                        tNa.Style.Add("TEXT-DECORATION", "none")
                        ' The file is opened by client script from server, database and a
                        ' "CID|Sequence" key plus the lower-cased suffix. The HRef is cleared so
                        ' the click runs only this script.
                        tNa.Attributes.Add("onclick", "openfile('" & cnn.DataSource & "','" & cnn.Database & "','" & CID & "|" & db_rs.Rows(Sequence)("Sequence") & "','" & db_rs.Rows(Sequence)("Suffix").ToString.ToLower & "',window)")
                        tNa.HRef = ""
                        tNa.Style.Add("CURSOR", "hand")
                        .Cells(2).Controls.Add(tNa)

                        '20081230长度
                        Dim span As New HtmlControls.HtmlGenericControl("span")
                        ' A null size is shown as 0 bytes.
                        Dim size As Long = IIf(IsDBNull(db_rs.Rows(Sequence)("Size")), 0, db_rs.Rows(Sequence)("Size"))
                        ' Each unit is picked by threshold and rounded to two decimals. For
                        ' example, 2048 shows "2 KB" and 1536000 shows 1536000/1048576, which is
                        ' "1.46 MB". The GB branch starts only at 2147483647.
                        If size < 1024 Then
                            span.InnerText = " (" & size & " Byte)"
                        ElseIf size < 1048576 Then
                            span.InnerText = "(" & Math.Round((size / 1024), 2) & " KB)"
                        ElseIf size < 2147483647 Then
                            span.InnerText = "(" & Math.Round((size / 1048576), 2) & " MB)"
                        Else
                            span.InnerText = "(" & Math.Round((size / 1073741824), 2) & " GB)"
                        End If
                        .Cells(2).Controls.Add(span)

                        If IsDate(db_rs.Rows(Sequence)("FileDate")) Then
                            .Cells(3).Text = CDate(db_rs.Rows(Sequence)("FileDate")).ToShortDateString
                        End If
                        .Cells(3).HorizontalAlign = HorizontalAlign.Center


                        If Grt.CanWrite Then
                            tNa = New HtmlControls.HtmlAnchor
                            tNa.InnerText = "更换"
                            Dim HRefs As String = "../File/ExchangeZW.aspx?TypeX=Files_Ext&ItemID=" & CID & "&SequenceX=" & db_rs.Rows(Sequence)("Sequence")
                            ' After the replace dialog is opened, the same link submits a form in
                            ' a sibling frame named MyProCard_IFRAME_Img.
                            tNa.HRef = "javascript:fGhzw('" & HRefs & "',410,280);window.parent.frames('MyProCard_IFRAME_Img').document.Form_Img.submit()"
                            .Cells(4).Controls.Add(tNa)

                            ' The row with Sequence 0 cannot be deleted. The positive Sequence
                            ' passed to fOtdo is the kind of value Page_Load treats as a delete
                            ' request in PSeq.
                            If db_rs.Rows(Sequence)("Sequence") > 0 Then
                                tNa = New HtmlControls.HtmlAnchor
                                tNa.InnerText = "删除"
                                tNa.HRef = "javascript:fOtdo(" & db_rs.Rows(Sequence)("Sequence") & ")"
                                .Cells(5).Controls.Add(tNa)
                            Else
                                .Cells(5).Text = "-"
                            End If
                        Else
                            .Cells(4).Text = "-" : .Cells(5).Text = "-"

                        End If

                        ' Column 6 is hidden at 0% unless Page_Load widened it under the same
                        ' ActiveX condition, so these edit links only show when both hold.
                        If Grt.CanWrite And ClsPub.HasActiveX Then
                            tNa = New HtmlControls.HtmlAnchor
                            tNa.InnerText = "编辑"
                            tNa.HRef = "javascript:Openfile(window.dialogArguments,'" & ClsPub.SV & "','" & ClsPub.DB & "','" & _
                                        ClsPub.OperationUid & "','" & CID & "'," & db_rs.Rows(Sequence)("Sequence") & ",0,false)"
                            .Cells(6).Controls.Add(tNa)
                        End If
                        If db_rs.Rows(Sequence)("Sequence") = 0 Then .Cells(1).Text = "正文"
                        .Cells(4).HorizontalAlign = HorizontalAlign.Center
                        .Cells(5).HorizontalAlign = HorizontalAlign.Center
                        .Cells(6).HorizontalAlign = HorizontalAlign.Center
                    End With
                    Itm += 1
                    If Itm = 10 Then Exit For
                Next
            Case "ysqd"
                For Sequence = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(Itm)
                        ' ProcessState 3 and 4 show fixed text in place of any link. Other states
                        ' get a view link only when DayBookID is present and positive.
                        If db_rs.Rows(Sequence)("ProcessState") = 3 Then
                            .Cells(8).Text = "被取消"
                        ElseIf db_rs.Rows(Sequence)("ProcessState") = 4 Then
                            .Cells(8).Text = "被终止"
                        Else
                            ' AndAlso keeps a DBNull DayBookID from reaching the numeric
                            ' comparison.
                            If Not IsDBNull(db_rs.Rows(Sequence)("DayBookID")) AndAlso _
                                db_rs.Rows(Sequence)("DayBookID") > 0 Then
                                tNa = New HtmlControls.HtmlAnchor
                                tNa.InnerText = "查看批注"
                                tNa.HRef = "javascript:fGhzw('ImgPhoto.aspx?CID=" & CID & "&TAB=daybookfile" & _
                                            "&DBID=" & db_rs.Rows(Sequence)("DayBookID") & "&AUID=" & db_rs.Rows(Sequence)("AUID") & "',400,300)"
                                .Cells(8).Controls.Add(tNa)
                            End If
                        End If
                        .Cells(8).HorizontalAlign = HorizontalAlign.Center
                    End With
                    Itm += 1
                    If Itm = 10 Then Exit For
                Next
            Case "pzqd"
                For Sequence = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(Itm)
                        tNa = New HtmlControls.HtmlAnchor
                        tNa.InnerText = "查看批注"
                        tNa.HRef = "javascript:fGhzw('ImgPhoto.aspx?CID=" & CID & "&TAB=daybookfile" & _
                                    "&DBID=" & db_rs.Rows(Sequence)("ID") & "',400,300)"
                        .Cells(6).Controls.Add(tNa)
                        .Cells(6).HorizontalAlign = HorizontalAlign.Center
                    End With
                    Itm += 1
                    If Itm = 10 Then Exit For
                Next
            Case "fsqd"
                For Sequence = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(Itm)
                        ' A null borrower becomes "", which means the copy is not lent out.
                        Dim BorrowerName As String = IIf(IsDBNull(db_rs.Rows(Sequence)("Borrower")), "", db_rs.Rows(Sequence)("Borrower"))
                        Dim PaperState As String = db_rs.Rows(Sequence)("State")

                        tNa = New HtmlControls.HtmlAnchor
                        tNa.InnerText = "修改状态"
                        tNa.HRef = "javascript:fGhzw('Card_Pa_Ch.aspx?CID=" & CID & "&Seq=" & db_rs.Rows(Sequence)("Sequence") & "',220,160)"
                        .Cells(6).Controls.Add(tNa)
                        .Cells(6).HorizontalAlign = HorizontalAlign.Center

                        tNa = New HtmlControls.HtmlAnchor
                        ' For a copy with no borrower, the borrow and issue links, separated by
                        ' "|", appear only when State is 正常; otherwise a dash is shown. For a
                        ' borrowed copy, a dash is shown when the trimmed State is 已发放, and a
                        ' return link otherwise.
                        If BorrowerName = "" Then
                            If PaperState = "正常" Then
                                tNa.InnerText = "借阅"
                                tNa.HRef = "javascript:fGhzw('Card_Pa_Borrow.aspx?CID=" & CID & "&BorrowID=" & db_rs.Rows(Sequence)("Sequence") & "',270,360)"
                                .Cells(7).Controls.Add(tNa)

                                tNa = New HtmlControls.HtmlAnchor
                                tNa.InnerText = "|"
                                .Cells(7).Controls.Add(tNa)

                                tNa = New HtmlControls.HtmlAnchor
                                tNa.InnerText = "发放"
                                tNa.HRef = "javascript:fGhzw('Card_Pa_put.aspx?CID=" & CID & "&BorrowID=" & db_rs.Rows(Sequence)("Sequence") & "',270,260)"
                            Else
                                tNa.InnerText = "-"
                            End If
                        Else
                            If PaperState.Trim = "已发放" Then
                                tNa.InnerText = "-"
                            Else
                                tNa.InnerText = "归还"
                                ' The "Ret&borrowid" text is what Page_Load parses to return the
                                ' copy. The borrower name goes through JsStr because it sits
                                ' inside a quoted script argument.
                                tNa.HRef = "javascript:fOtdo('Ret&" & db_rs.Rows(Sequence)("borrowid") & "'," & db_rs.Rows(Sequence)("Sequence") & ",'" & JsStr(db_rs.Rows(Sequence)("Borrower")) & "')"
                            End If
                        End If
                        .Cells(7).Controls.Add(tNa)
                        .Cells(7).HorizontalAlign = HorizontalAlign.Center
                    End With
                    Itm += 1
                    If Itm = 10 Then Exit For
                Next
            Case "zwmb"
                For Sequence = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(Itm)
                        Dim ima As New HtmlControls.HtmlImage

                        ima.Height = 16 : ima.Width = 16
                        ' The suffix prefix selects the row kind: "^" is the synthetic parent row
                        ' inserted in Page_Load, "#" is a sub-directory, and anything else is a
                        ' template file.
                        If db_rs.Rows(Sequence)("Suffix").ToString.IndexOf("^"c) = 0 Then
                            ima.Src = "..\images\UP1LVL.GIF"
                        Else
                            If db_rs.Rows(Sequence)("Suffix").ToString.IndexOf("#"c) = 0 Then
                                DGrid.Items(Itm).Cells(1).Text = "目录"
                                DGrid.Items(Itm).Cells(2).Text = ""
                            End If
                            ima.Src = IcoCreat.GetSufImgPath(db_rs.Rows(Sequence)("Suffix"), 0, 0, 0, 0, 16, False)
                        End If
                        .Cells(0).Controls.Add(ima)

                        Dim ima2 As New HtmlControls.HtmlGenericControl
                        ima2.InnerText = db_rs.Rows(Sequence)("Subject")
                        .Cells(0).Controls.Add(ima2)
                        tNa = New HtmlControls.HtmlAnchor
                        If db_rs.Rows(Sequence)("Suffix").ToString.IndexOf("#"c) = 0 Then
                            tNa.InnerText = "进入下级目录"
                            ' Both directory links send "Into&ID", the command Page_Load reads
                            ' from PSeq to choose which directory to list.
                            tNa.HRef = "javascript:fNtdo('Into&" & db_rs.Rows(Sequence)("ID") & "')"
                        ElseIf db_rs.Rows(Sequence)("Suffix").ToString.IndexOf("^"c) = 0 Then
                            tNa.InnerText = "返回上级目录"
                            tNa.HRef = "javascript:fNtdo('Into&" & db_rs.Rows(Sequence)("ID") & "')"
                        Else
                            tNa.InnerText = "套用"
                            tNa.HRef = "javascript:fMtdo('" & db_rs.Rows(Sequence)("ID") & "')"
                        End If
                        .Cells(3).Controls.Add(tNa)
                        .Cells(3).HorizontalAlign = HorizontalAlign.Center


                    End With
                    Itm += 1
                    If Itm = 10 Then Exit For
                Next
            Case "jkjl", "lrjl"
                For Sequence = DGrid.CurrentPageIndex * 10 To db_count - 1
                    ' Only the quantity column needs alignment for the stock-in and stock-out
                    ' lists.
                    DGrid.Items(Itm).Cells(3).HorizontalAlign = HorizontalAlign.Center
                    Itm += 1
                    If Itm = 10 Then Exit For
                Next
            Case "lswj"
                For Sequence = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(Itm)
                        .Cells(0).Style.Add("word-break", "break-all")
                        Dim ima As New HtmlControls.HtmlImage
                        ima.Height = 16 : ima.Width = 16
                        ima.Src = IcoCreat.GetSufImgPath(db_rs.Rows(Sequence)("Suffix"), 0, 0, 0, 0, 16, False)
                        .Cells(0).Controls.Add(ima)
                        ' This list truncates subjects at 20 characters, half the limit of wjqd,
                        ' because the cell is narrower.
                        Dim FullSubject As String = db_rs.Rows(Sequence)("Subject") : Dim Text1 As String = Left(FullSubject, 20)
                        If FullSubject <> Text1 Then Text1 = Text1 & "……"
                        tNa = New HtmlControls.HtmlAnchor
                        tNa.InnerText = Text1 & db_rs.Rows(Sequence)("Suffix").ToString.ToLower
                        tNa.Title = FullSubject '------以下这几句话为打开文件
                        tNa.Style.Add("TEXT-DECORATION", "none")
                        ' Versions are opened by "-1|ID" instead of "CID|Sequence", so the same
                        ' openfile script can tell a version row from an attachment.
                        tNa.Attributes.Add("onclick", "openfile('" & cnn.DataSource & "','" & cnn.Database & "','" & -1 & "|" & db_rs.Rows(Sequence)("ID") & "','" & db_rs.Rows(Sequence)("Suffix").ToString.ToLower & "',window)")
                        tNa.HRef = ""
                        tNa.Style.Add("CURSOR", "hand")
                        .Cells(0).Controls.Add(tNa)

                        '20810102大小
                        Dim span As New HtmlControls.HtmlGenericControl("span")
                        Dim size As Long = db_rs.Rows(Sequence)("Size")
                        If size < 1024 Then
                            span.InnerText = " (" & size & " Byte)"
                        ElseIf size < 1048576 Then
                            span.InnerText = "(" & Math.Round((size / 1024), 2) & " KB)"
                        ElseIf size < 2147483647 Then
                            span.InnerText = "(" & Math.Round((size / 1048576), 2) & " MB)"
                        Else
                            span.InnerText = "(" & Math.Round((size / 1073741824), 2) & " GB)"
                        End If
                        .Cells(0).Controls.Add(span)

                        ' The same 1024/2048 rights test Page_Load uses before deleting a version.
                        If (Grt.RightCode And 1024) > 0 Or (Grt.RightCode And 2048) > 0 Then  '删除权限
                            tNa = New HtmlControls.HtmlAnchor
                            tNa.InnerText = "删除"
                            tNa.HRef = "javascript:fOtdo(" & db_rs.Rows(Sequence)("ID") & ")"

                            .Cells(4).Controls.Add(tNa)
                        Else
                            .Cells(4).Text = "-"
                        End If
                        .Cells(4).HorizontalAlign = HorizontalAlign.Center
                    End With
                    Itm += 1
                    If Itm = 10 Then Exit For
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Escapes text for a single-quoted script string inside an HTML attribute. Backslash is
    ''' replaced first so the backslashes added later are not doubled. For example, a'b becomes
    ''' a\'b, a double quote becomes \x22 and a line break becomes \r\n.
    ''' </summary>
    Private Function JsStr(ByVal s As Object) As String
        Dim t As String = Convert.ToString(s)
        Return t.Replace("\", "\\").Replace("'", "\'").Replace("""", "\x22").Replace("%", "\x25") _
                .Replace("<", "\x3c").Replace(">", "\x3e").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        ' Closes the connection opened in Page_Load once the page is finished, whichever card
        ' branch ran.
        If Not cnn Is Nothing Then cnn.Close()
    End Sub

End Class
