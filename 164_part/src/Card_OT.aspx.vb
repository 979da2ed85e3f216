Imports System.Net.NetworkCredential 
Imports System.Net.Mail 
Imports System.Data.SqlClient
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Security.Cryptography
Imports System.Globalization.CultureInfo
Imports ZaltaTro

''' <summary>
''' Serves one of several list cards for the item whose ID is the CID query value; the Card value
''' picks which list loads into DGrid and which action links appear. Page_Load builds the columns,
''' runs any pending action posted in PSeq, loads the rows and pads them to whole 10-row pages.
''' AddLink then fills per-row links and icons for the visible page. The paging handlers change
''' CurrentPageIndex and call end_Click, which rebinds and reruns AddLink.
''' </summary>
Public Class Property_Card_OT
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Its columns are created in code on every request. All paging code assumes 10 rows per page:
    ''' the padding in Page_Load, the j = 10 exits in AddLink and the page arithmetic in the
    ''' handlers.
    ''' </summary>
    Protected WithEvents DGrid As System.Web.UI.WebControls.DataGrid
    Protected WithEvents conno As System.Web.UI.WebControls.Label
    Protected WithEvents nowno As System.Web.UI.WebControls.Label
    Protected WithEvents count As System.Web.UI.WebControls.Label
    Protected WithEvents homep As System.Web.UI.WebControls.LinkButton
    Protected WithEvents upp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents nextp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lastp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents TBno As System.Web.UI.WebControls.TextBox
    Protected WithEvents go As System.Web.UI.WebControls.LinkButton
    Protected WithEvents TDPress As System.Web.UI.HtmlControls.HtmlTableCell
    ''' <summary>
    ''' Carries a pending action from client script into the next postback. It holds a bare number
    ''' for a delete, "Ret&amp;&lt;id&gt;" for a return, "Add&amp;&lt;n&gt;" to add copies, or
    ''' "Into&amp;&lt;id&gt;" to browse a folder.
    ''' </summary>
    Protected WithEvents PSeq As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents DIVinput As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Filled from the CID query value by implicit conversion, so a missing value becomes 0.
    ''' </summary>
    Private CID As Long
    Private Card As String
    ''' <summary>
    ''' Stays False unless the query string has RIG. Even then it can only be narrowed by the
    ''' current user's rights, never widened.
    ''' </summary>
    Private RIG As Boolean
    Private clPub As New ClsPub
    ''' <summary>
    ''' Holds the rows of the selected card. Page_Load pads it with blank rows, and AddLink indexes
    ''' it directly by absolute row number.
    ''' </summary>
    Dim db_rs As DataTable
    ''' <summary>
    ''' Real row count before padding. AddLink uses it to stop before the blank filler rows.
    ''' </summary>
    Dim db_count As Int16
    ''' <summary>
    ''' Shared holder for every anchor built. Whatever anchor it holds when the Select ends is
    ''' styled and added to TDPress.
    ''' </summary>
    Private tNa As HtmlAnchor
    ''' <summary>
    ''' Reloaded with GetRight at several points, so later checks see rights as they stand after any
    ''' delete on this request. AddLink reads the copy left by Page_Load.
    ''' </summary>
    Private Grt As ZaltaTro.ClTo_G.Cls_GetRight

    ''' <summary>
    ''' Taken from clPub on each load and closed in Page_Unload.
    ''' </summary>
    Dim cnn As SqlConnection
    Private GARRAVEX As New Global.GARRAVEX.ICO.GetCreat

    ''' <summary>
    ''' Expiry is set one second in the past, plus no-cache headers, so the browser re-requests the
    ''' page instead of showing a stale list after a delete.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    ''' <summary>
    ''' Data flow: read the query values and narrow RIG. Then, per card, run any PSeq action, choose
    ''' headers, fields and widths, load db_rs and build the toolbar anchor. Finally create grid
    ''' columns, pad rows and bind. AddLink runs here only on the first request; on postbacks the
    ''' paging handlers call it through end_Click.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cnn = clPub.cnQuatatix
        CID = Request.QueryString("CID")
        Card = Request.QueryString("Card")
        If Not Request.QueryString("RIG") Is Nothing Then
            RIG = CType(Request.QueryString("RIG"), Boolean)
            Grt = New ClTo_G.Cls_GetRight
            Grt.ID = CID
            Grt.GetRight(cnn) '查询串的RIG只能收窄：可写与否按当前用户的权限取，如属性页所取
            RIG = RIG AndAlso (Grt.CanWrite Or Grt.CanOtherFieldWrite)
        End If
        ' The three arrays are parallel; entry k gives the header, DataField and width of grid
        ' column k. An empty DataField leaves the cell for AddLink to fill.
        Dim db_field() As String = Nothing
        Dim db_fieldHead() As String = Nothing
        Dim db_width() As String = Nothing
        Dim iRow As Int16
        Dim RowNum As Int16

        Select Case Card
            Case "wjqd"
                Grt = New ClTo_G.Cls_GetRight
                Grt.ID = CID
                Grt.GetRight(cnn)
                ' Val returns 0 for text such as "Ret&5" or "", so only a posted bare positive
                ' number triggers the delete, and only for a user with CanWrite.
                If Val(PSeq.Value) > 0 AndAlso Grt.CanWrite Then
                    SetPageNoCache()
                    Dim DelFle_Ext As New ClTo_D.Cls_DelFile_Ext_No
                    DelFle_Ext.CID = CID
                    DelFle_Ext.Sequence = Val(PSeq.Value)
                    DelFle_Ext.DelFile_Ext_No(cnn)
                End If

                db_fieldHead = New String() {"", "顺序", "题名", "日期", "", "", ""}
                db_field = New String() {"", "Sequence", "", "FileDate", "", "", ""}
                ' The "0%" width hides column 6 unless the ActiveX branch below widens it.
                db_width = New String() {"1%", "5%", "60%", "15%", "10%", "10%", "0%"}

                Dim GetFiles As New ClTo_G.Cls_GetFileList
                GetFiles.CID = CID
                db_rs = GetFiles.GetFileList(cnn)
                If Not db_rs Is Nothing Then
                    Dim GetKind As New ClTo_G.Cls_GetKind
                    GetKind.CID = CID
                    ' Uses And, so GetKind is queried even when the list is empty.
                    If db_rs.Rows.Count > 0 And GetKind.GetKind(cnn) > 0 Then
                        ' When GetKind is positive, a leading row with Sequence 0 is dropped from
                        ' the list. AcceptChanges commits the removal before padding and binding.
                        If db_rs.Rows(0).Item("Sequence") = 0 Then
                            db_rs.Rows.Remove(db_rs.Rows(0))
                            db_rs.AcceptChanges()
                        End If
                    End If
                End If
                ' Rights are fetched again after the optional delete. The toolbar checks below and
                ' AddLink use this copy.
                Grt = New ClTo_G.Cls_GetRight
                Grt.ID = CID
                Grt.GetRight(cnn)

                ' Either the narrowed RIG flag or the NewFile/Borrow right is enough to offer
                ' adding attachments.
                If RIG Or Grt.CanNewFile Or Grt.CanBorrow Then
                    tNa = New HtmlAnchor
                    tNa.InnerText = "[增加附件]"
                    tNa.HRef = "javascript:fGhzw('../File/Append_Attach.aspx?TypeX=File&ItemID=" & CID & "',460,260)"
                    '不支持ActiveX时不要显示以下按钮 
                    If ClsPub.HasActiveX Then
                        ' With ActiveX, the add anchor is placed at once and tNa is replaced by
                        ' the multi-select anchor, which is added after the Select. Without
                        ' ActiveX, the add anchor itself is added there.
                        tNa.Attributes.Add("class", "btn")
                        TDPress.Controls.Add(tNa)

                        tNa = New HtmlAnchor
                        tNa.InnerText = "◆"
                        tNa.Title = "多选添加…"
                        tNa.HRef = "javascript:inputf('" & ClsPub.SV & "','" & ClsPub.DB & "','" & ClsPub.OperationUid & "','" & ClsPub.Password & "'," & CID & ")"
                        ' Narrowing columns 2, 4 and 5 and setting column 6 to 8% makes the
                        ' "modify" column visible. Widths then total 95% instead of 101%.
                        db_width(2) = "50%"
                        db_width(4) = "8%"
                        db_width(5) = "8%"
                        db_width(6) = "8%"
                    End If

                End If
            Case "ysqd"
                ' Column 8 has no DataField; AddLink writes a state text or a note link into it.
                db_fieldHead = New String() {"", "批次", "顺序", "程序", "经办人", "发送时间", "邮送地址", "回复时间", ""}
                db_field = New String() {"", "batch", "Sequence", "Process", "Receiver", "Mailtotime", "Address", "Re_time", ""}
                db_width = New String() {"1%", "5%", "5%", "5%", "10%", "15%", "30%", "15%", "15%"}

                Dim GetMailTo As New ClTo_G.Cls_GetMailTo
                GetMailTo.CID = CID
                db_rs = GetMailTo.GetMailTo(cnn)

                tNa = New HtmlAnchor
                tNa.InnerText = "[新建流程邮件]"
                tNa.Target = "_blank"
                tNa.HRef = "../ProcessMail/MailStart.aspx?type=NewMail&SV=" & ClsPub.SV & "&DB=" & ClsPub.DB & "&CID=" & CID
                ' The target URL moves into an onclick that opens it through dialogArguments. HRef
                ' is then cleared so a click does not also navigate this frame.
                tNa.Attributes.Add("onclick", "dialogArguments.open('" & tNa.HRef & "')")
                tNa.HRef = ""
                tNa.Style.Add("CURSOR", "hand")
            Case "pzqd"
                db_fieldHead = New String() {"", "批注时间", "职能", "批注人", "地址", "描述", ""}
                db_field = New String() {"", "Time", "Process", "Author", "Address", "Description", ""}
                db_width = New String() {"1%", "20%", "10%", "15%", "20%", "20%", "15%"}
                'GET 批注
                Dim GetDaybook As New ClTo_G.Cls_GetDaybook
                GetDaybook.CID = CID
                GetDaybook.NotMail = "NotMail"
                db_rs = GetDaybook.GetDayBook(cnn)

                tNa = New HtmlAnchor
                tNa.InnerText = "[添加批注]"
                tNa.HRef = "javascript:fGhzw('Card_ZW.aspx?CID=" & CID & "&TAB=daybookfiles',500,460)"
            Case "jyqd"
                db_fieldHead = New String() {"", "顺序", "借阅人", "借阅经办人", "批准人", "借阅人地址", "借阅时间", "归还时间", "归还经办人"}
                db_field = New String() {"", "Sequence", "Borrower", "Bo_Officer", "Ratifier", "Address", "Bo_Time", "Re_Time", "Re_Officer"}
                db_width = New String() {"1%", "5%", "10%", "12%", "10%", "15%", "12%", "12%", "12%"}
                'GET 借阅清单
                Dim GetBorrow As New ClTo_G.Cls_GetBorrow
                GetBorrow.CID = CID
                db_rs = GetBorrow.GetBorrow(cnn)
            Case "fsqd"
                db_fieldHead = New String() {"", "顺序", "状态", "借阅人", "借阅次数", "描述", "", ""}
                db_field = New String() {"", "Sequence", "State", "Borrower", "Frequency", "Description", "", ""}
                db_width = New String() {"1%", "5%", "5%", "10%", "8%", "27%", "10%", "15%"}
                '借出或归还处理
                If PSeq.Value <> "" Then
                    If PSeq.Value.IndexOf("Ret") = 0 Then
                        Dim borrowReturn As New ClTo_B.Cls_BorrowOff
                        borrowReturn.CID = CID
                        ' Expects "Ret&<number>"; the part after the first & is the borrow ID
                        ' passed to BorrowOff.
                        borrowReturn.BorrowID = CType(PSeq.Value.Split("&")(1), Integer)
                        borrowReturn.BorrowOff(cnn)

                        Dim rs_Prom As New ClTo_P.Cls_PromptInfo
                        ' First call, with Action "GETSQL", lists the prompt rows whose
                        ' description matches "Promint3=<borrow id>". Each returned row is then
                        ' sent back with Action "OK", Status 9 and its own ID.
                        rs_Prom.Action = "GETSQL"

                        rs_Prom.CID = CID
                        rs_Prom.Decription = "Promint3=" & borrowReturn.BorrowID
                        rs_Prom.StartTime = Now
                        rs_Prom.EndTime = Now
                        rs_Prom.PromCHR1 = ""
                        rs_Prom.PromCHR2 = ""
                        rs_Prom.PromCHR3 = ""
                        ' db_rs briefly holds the prompt rows. It is replaced by the paper list
                        ' below before anything is bound.
                        db_rs = rs_Prom.PromptInfo(cnn)
                        If db_rs.Rows.Count > 0 Then
                            rs_Prom.Action = "OK"
                            rs_Prom.Status = 9
                            For iRow = 0 To db_rs.Rows.Count - 1
                                rs_Prom.ID = db_rs.Rows(iRow).Item("ID")
                                rs_Prom.PromptInfo(cnn)
                            Next
                        End If
                        '自动刷新 Prompt_Frame.aspx 提示信息区域
                        Response.Write("<Script>window.frameElement.parentElement.previousSibling.firstChild.src=''</Script>")
                    End If
                End If


                Dim GetPapers As New ClTo_G.Cls_GetPapers
                GetPapers.CID = CID
                db_rs = GetPapers.GetPapers(cnn)

                ' Adding copies needs the narrowed RIG flag; the link and the Add action are both
                ' skipped without it.
                If RIG Then
                    tNa = New HtmlAnchor
                    tNa.InnerText = "[增加份数]"
                    ' fGhzw is called with a single argument here, unlike the other toolbar links
                    ' that pass a URL and a size.
                    tNa.HRef = "javascript:fGhzw('Addpa')"
                    If PSeq.Value <> "" Then
                        If PSeq.Value.IndexOf("Add") = 0 Then
                            Dim addPa As New ClTo_A.Cls_AddPaper
                            addPa.CID = CID
                            ' Quantity is the posted count plus the rows already listed. VB's +
                            ' turns the string part into a number, so "Add&3" with 5 existing
                            ' copies sends 8. The list is reloaded afterwards so the new copies
                            ' show.
                            addPa.Quantity = CInt(PSeq.Value.Split("&")(1) + db_rs.Rows.Count)
                            addPa.AddPaper(cnn)
                            db_rs = GetPapers.GetPapers(cnn)
                        End If
                    End If
                End If
            Case "rzqd"
                db_fieldHead = New String() {"", "操作", "操作人", "时间", "描述"}
                db_field = New String() {"", "Operation", "UpdateUser", "UpdateTime", "Description"}
                db_width = New String() {"1%", "20%", "20%", "20%", "40%"}
                Dim GetHis As New ClTo_G.Cls_GetHistory
                GetHis.CID = CID
                db_rs = GetHis.GetHistory(cnn)
            Case "jkjl"
                db_fieldHead = New String() {"", "经办人", "进货日期", "进货数量", "备注"}
                db_field = New String() {"", "officer", "indate", "quantity", "Description"}
                db_width = New String() {"1%", "15%", "20%", "15%", "50%"}
                Dim GetJK As New ClTo_G.Cls_GetGoodsIn
                GetJK.CID = CID
                db_rs = GetJK.GetGoodsIn(cnn)
                If RIG Then
                    tNa = New HtmlAnchor
                    tNa.InnerText = "[进货]"
                    tNa.HRef = "javascript:fGhzw('GoodInOut.aspx?CID=" & CID & "&Card=JK',320,310)"
                End If
            Case "lrjl"
                db_fieldHead = New String() {"", "领用人", "领用日期", "领用数量", "经办人", "备注"}
                db_field = New String() {"", "goodsuser", "outdate", "quantity", "officer", "Description"}
                db_width = New String() {"1%", "15%", "20%", "15%", "15%", "35%"}
                Dim GetOut As New ClTo_G.Cls_GetGoodsOut
                GetOut.CID = CID
                db_rs = GetOut.GetGoodsOut(cnn)
                If RIG Then
                    tNa = New HtmlAnchor
                    tNa.InnerText = "[领用]"
                    tNa.HRef = "javascript:fGhzw('GoodInOut.aspx?CID=" & CID & "&Card=LR',320,310)"
                End If
            Case "zwmb"
                db_fieldHead = New String() {"主题", "后缀", "大小(Byte)", ""}
                ' Column 0 has no DataField; AddLink builds the icon and subject there and puts
                ' the folder action link in column 3.
                db_field = New String() {"", "suffix", "size", ""}
                db_width = New String() {"60%", "8%", "15%", "17%"}

                Dim OpenCat As New ClTo_O.Cls_OpenCategory

                ' With "Into&<id>" the chosen folder is listed; with an empty field the item's own
                ' CID is. The field is not cleared for this card, so the chosen folder survives
                ' paging postbacks.
                If PSeq.Value <> "" Then
                    If PSeq.Value.IndexOf("Into") = 0 Then
                        OpenCat.CID = PSeq.Value.Split("&")(1)
                    End If
                Else
                    OpenCat.CID = CID
                End If


                db_rs = OpenCat.OpenCategory(cnn)
                ' Inside a subfolder, a synthetic first row is inserted pointing to the folder's
                ' parent (the PID from GetCatalog). Its "^" suffix makes AddLink render it as the
                ' up link, and it counts toward db_count and paging.
                If OpenCat.CID <> CID Then
                    db_rs.Rows.InsertAt(db_rs.NewRow, 0)
                    clPub.Gca.CID = OpenCat.CID
                    db_rs.Rows(0).Item("ID") = clPub.Gca.GetCatalog(cnn).Rows(0).Item("PID")
                    db_rs.Rows(0).Item("Subject") = "上层目录..."
                    db_rs.Rows(0).Item("Suffix") = "^"
                End If
            Case "lswj"
                Grt = New ClTo_G.Cls_GetRight
                Grt.ID = CID
                Grt.GetRight(cnn)
                ' Version deletes need bit 1024 or 2048 of RightCode. The same test gates the
                ' delete links drawn in AddLink.
                If Val(PSeq.Value) > 0 AndAlso ((Grt.RightCode And 1024) > 0 Or (Grt.RightCode And 2048) > 0) Then
                    SetPageNoCache()
                    Dim DelFleVer As New ClTo_D.Cls_DelFileVers
                    DelFleVer.ID = Val(PSeq.Value)
                    DelFleVer.DelFileVers(cnn)
                End If
                ' Rights are reloaded after the possible delete, as in the wjqd card.
                Grt = New ClTo_G.Cls_GetRight
                Grt.ID = CID
                Grt.GetRight(cnn)

                db_fieldHead = New String() {"主题", "责任者", "文件日期", "加入时间", ""}
                db_field = New String() {"Subject", "Author", "FileDate", "UpdateTime", ""}
                db_width = New String() {"45%", "19%", "15%", "15%", "6%"}
                Dim GetFileVers As New ClTo_G.Cls_GetFileVers
                GetFileVers.CID = CID
                db_rs = GetFileVers.GetFileVers(cnn)

        End Select

        ' The input area is shown only on the fsqd card.
        If Card <> "fsqd" Then
            DIVinput.Visible = False
        End If
        ' The hidden field posts its value back, so clearing it stops a delete, return or add from
        ' running again on the next postback. zwmb keeps it as the current folder.
        If Card <> "zwmb" Then
            PSeq.Value = ""
        End If
        ' No anchor exists when the card built none, for example jyqd, rzqd or a jkjl/lrjl card
        ' without RIG.
        If Not tNa Is Nothing Then
            tNa.Attributes.Add("class", "btn")
            TDPress.Controls.Add(tNa)
        End If

        If Not db_fieldHead Is Nothing Then
            'DGrid' 设置 Grid
            For iRow = 0 To db_fieldHead.Length - 1
                Dim BC As New BoundColumn
                BC.HeaderText = db_fieldHead(iRow)
                BC.DataField = db_field(iRow)
                BC.ItemStyle.Width = New Unit(db_width(iRow))
                ' A "0%" width hides the column instead of rendering it.
                If db_width(iRow) = "0%" Then
                    BC.Visible = False
                End If
                DGrid.Columns.Add(BC)
            Next
        End If

        'DGrid' 绑定数据源
        If Not db_rs Is Nothing Then
            ' Pads to whole 10-row pages so every page fills the grid. 23 rows gives 23 Mod 10 =
            ' 3, so 7 blank rows are added, making 30 rows and 3 pages. 0 rows gives 10 blank rows
            ' and one empty page; 20 rows gets no padding.
            db_count = db_rs.Rows.Count
            RowNum = db_count Mod 10
            If RowNum <> 0 Or db_count = 0 Then
                RowNum = 10 - RowNum
                For iRow = 0 To RowNum - 1
                    db_rs.Rows.Add(db_rs.NewRow)
                Next
            End If
            DGrid.DataSource = New DataView(db_rs)
            ' DataBind fails when CurrentPageIndex is at or beyond the page count. The index is
            ' therefore reset to 0 for the bind and restored only if the new data still has that
            ' page, for example after a delete shrinks the list.
            iRow = DGrid.CurrentPageIndex
            DGrid.CurrentPageIndex = 0
            DGrid.DataBind()
            If iRow < DGrid.PageCount Then
                DGrid.CurrentPageIndex = iRow
            End If
            ' Shows the real count, not the padded one.
            conno.Text = db_count
            count.Text = DGrid.PageCount

            If Not Page.IsPostBack Then
                SetPageNoCache()
                AddLink()
                nowno.Text = DGrid.CurrentPageIndex + 1
                TBno.Text = nowno.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decorates only the rows of the current page. i walks db_rs from CurrentPageIndex * 10, while
    ''' j walks DGrid.Items from 0, stopping at db_count or after 10 items, so filler rows are never
    ''' touched. Page index 2 with 23 real rows gives i = 20..22 and j = 0..2. This relies on the
    ''' grid items following db_rs order.
    ''' </summary>
    Private Sub AddLink()
        Dim i As Int16, j As Int16 = 0
        Dim stri As String, btr As String
        Dim sLi As Int64
        Dim I_Control As HtmlControls.HtmlControl
        Dim Img As HtmlControls.HtmlControl
        Dim Lo As HtmlControls.HtmlContainerControl
        Dim iLng As Int64
        Dim tSp As HtmlControls.HtmlControl
        Select Case Card
            Case "wjqd"
                For i = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(j)
                        '题名
                        .Cells(2).Style.Add("word-break", "break-all")

                        I_Control = New HtmlImage
                        With CType(I_Control, HtmlImage)
                            .Height = 16
                            .Width = 16
                            .Src = Me.GARRAVEX.GetSufImgPath(db_rs.Rows(i).Item("Suffix"), 0, 0, 0, 0, 16, False)

                        End With
                        .Cells(2).Controls.Add(I_Control)

                        ' Long subjects are cut to 40 characters plus an ellipsis, with the full
                        ' text kept in the tooltip. A 45-character subject shows its first 40.
                        stri = CStr(db_rs.Rows(i).Item("Subject"))
                        btr = Strings.Left(stri, 40)
                        If stri <> btr Then
                            btr = btr & "……"
                        End If

                        tNa = New HtmlAnchor
                        tNa.InnerText = btr & db_rs.Rows(i).Item("Suffix").ToString.ToLower

                        tNa.Title = stri
                        tNa.Style.Add("TEXT-DECORATION", "none")
                        ' The open call passes the connection's server and database,
                        ' "CID|Sequence" and the lower-cased suffix to dialogArguments.openfile.
                        tNa.Attributes.Add("onclick", "dialogArguments.openfile('" & cnn.DataSource & "','" & cnn.Database & "','" & CID & "|" & db_rs.Rows(i).Item("Sequence") & "','" & db_rs.Rows(i).Item("Suffix").ToString.ToLower & "',window)")
                        tNa.HRef = ""
                        tNa.Style.Add("CURSOR", "hand")
                        .Cells(2).Controls.Add(tNa)


                        tSp = New HtmlGenericControl("span")
                        With CType(tSp, HtmlContainerControl)
                            ' A null Size counts as 0 bytes.
                            iLng = IIf(IsDBNull(db_rs.Rows(i).Item("Size")), 0, db_rs.Rows(i).Item("Size"))
                            ' Sizes under 1024 show as bytes and under 1 MiB as KB with two
                            ' decimals. Up to 2147483647 they show as MB, and beyond that as GB.
                            ' For example 1536 shows as 1.5 KB and 3145728 as 3 MB.
                            If iLng < 1024 Then
                                .InnerText = " (" & iLng & " Byte)"
                            ElseIf iLng < 1024 * 1024 Then
                                .InnerText = "(" & CStr(Math.Round(iLng / 1024, 2)) & " KB)"
                            ElseIf iLng < 2147483647 Then
                                .InnerText = "(" & CStr(Math.Round(iLng / 1048576, 2)) & " MB)"
                            Else
                                .InnerText = "(" & CStr(Math.Round(iLng / 1073741824, 2)) & " GB)"
                            End If

                        End With
                        .Cells(2).Controls.Add(tSp)
                        ' Non-date values keep the text the BoundColumn already wrote.
                        If IsDate(db_rs.Rows(i).Item("FileDate")) Then
                            .Cells(3).Text = CType(db_rs.Rows(i).Item("FileDate"), Date).ToShortDateString
                        End If
                        .Cells(3).HorizontalAlign = HorizontalAlign.Center
                        
                        '附件的更换
                        If Grt.CanWrite Then
                            tNa = New HtmlAnchor
                            tNa.InnerText = "更换"
                            stri = "../File/ExchangeZW.aspx?TypeX=Files_Ext&ItemID=" & CID & _
                            "&SequenceX=" & db_rs.Rows(i).Item("Sequence")
                             
                            ' After opening the exchange dialog, the script also submits Form_Img
                            ' in the sibling frame MyProCard_IFRAME_Img.
                            tNa.HRef = "javascript:fGhzw('" & stri & "',410,280);window.parent.frames('MyProCard_IFRAME_Img').document.Form_Img.submit()"
                            .Cells(4).Controls.Add(tNa)

                            '判断附件ID大于0，编号为0的正文不提供删除
                            If db_rs.Rows(i).Item("Sequence") > 0 Then
                                tNa = New HtmlAnchor
                                tNa.InnerText = "删除"

                                tNa.HRef = "javascript:fOtdo(" & db_rs.Rows(i).Item("Sequence") & ")"
                                .Cells(5).Controls.Add(tNa)
                            Else
                                .Cells(5).Text = "-"
                            End If
                        Else
                            .Cells(4).Text = "-"
                            .Cells(5).Text = "-"
                        End If

                        ' The modify link needs both write right and ActiveX, matching the branch
                        ' in Page_Load that makes column 6 visible.
                        If Grt.CanWrite And ClsPub.HasActiveX Then

                            tNa = New HtmlAnchor
                            tNa.InnerText = "修改"
                            tNa.HRef = "javascript:Openfile(window.dialogArguments,'" & ClsPub.SV & "','" & ClsPub.DB & "','" & ClsPub.OperationUid & "','" & CID & "'," & db_rs.Rows(i).Item("Sequence") & ",0,false)"
                            .Cells(6).Controls.Add(tNa)
                        End If

                        '将正文显示时将正文的标题改为正文
                        If db_rs.Rows(i).Item("Sequence") = 0 Then
                            .Cells(1).Text = "正文"
                        End If


                        .Cells(4).HorizontalAlign = HorizontalAlign.Center

                        .Cells(5).HorizontalAlign = HorizontalAlign.Center
                        .Cells(6).HorizontalAlign = HorizontalAlign.Center
                    End With
                    j = j + 1
                    If j = 10 Then
                        Exit For
                    End If
                Next
            Case "ysqd"
                For i = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(j)
                        ' A ProcessState of 3 or 4 puts a fixed status text in column 8. Otherwise
                        ' a positive DayBookID adds a link to view that note, and a null or
                        ' non-positive one leaves the cell empty.
                        If db_rs.Rows(i).Item("ProcessState") = 3 Then
                            .Cells(8).Text = "被取消"
                        ElseIf db_rs.Rows(i).Item("ProcessState") = 4 Then
                            .Cells(8).Text = "被终止"
                        ElseIf Not IsDBNull(db_rs.Rows(i).Item("DayBookID")) Then
                            If db_rs.Rows(i).Item("DayBookID") > 0 Then
                                tNa = New HtmlAnchor
                                tNa.InnerText = "查看批注"
                                tNa.HRef = "javascript:fGhzw('ImgPhoto.aspx?CID=" & CID & "&TAB=daybookfile" & "&DBID=" & db_rs.Rows(i).Item("DayBookID") & "&AUID=" & db_rs.Rows(i).Item("AUID") & "',400,300)"
                                .Cells(8).Controls.Add(tNa)
                            End If
                        End If
                        .Cells(8).HorizontalAlign = HorizontalAlign.Center
                    End With
                    j = j + 1
                    If j = 10 Then
                        Exit For
                    End If
                Next
            Case "pzqd"
                For i = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(j)
                        tNa = New HtmlAnchor
                        tNa.InnerText = "查看批注"
                        ' Every note row gets a view link keyed by its own ID.
                        tNa.HRef = "javascript:fGhzw('ImgPhoto.aspx?CID=" & CID & "&TAB=daybookfile" & "&DBID=" & db_rs.Rows(i).Item("ID") & "',400,300)"
                        .Cells(6).Controls.Add(tNa)
                        .Cells(6).HorizontalAlign = HorizontalAlign.Center
                    End With
                    j = j + 1
                    If j = 10 Then
                        Exit For
                    End If
                Next
            Case "fsqd"
                For i = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(j)
                        ' A null Borrower is treated as empty, meaning the copy is not lent out.
                        stri = IIf(IsDBNull(db_rs.Rows(i).Item("Borrower")), "", db_rs.Rows(i).Item("Borrower"))
                        btr = db_rs.Rows(i).Item("State")
                        tNa = New HtmlAnchor
                        tNa.InnerText = "修改状态"
                        tNa.HRef = "javascript:fGhzw('Card_Pa_Ch.aspx?CID=" & CID & "&Seq=" & db_rs.Rows(i).Item("Sequence") & "',220,200)"
                        .Cells(6).Controls.Add(tNa)
                        .Cells(6).HorizontalAlign = HorizontalAlign.Center

                        tNa = New HtmlAnchor
                        ' Free copies in state "正常" get a borrow link and an issue link. Other
                        ' free copies get a plain "-". Lent copies get a return link that posts
                        ' "Ret&<borrowid>", which Page_Load handles.
                        If stri = "" Then
                            If btr = "正常" Then
                                tNa.InnerText = "借阅"
                                tNa.HRef = "javascript:fGhzw('Card_Pa_Borrow.aspx?CID=" & CID & "&BorrowID=" & db_rs.Rows(i).Item("Sequence") & "',270,360)"
                                .Cells(7).Controls.Add(tNa)

                                tNa = New HtmlAnchor
                                tNa.InnerText = "发放"
                                tNa.HRef = "javascript:fGhzw('Card_Pa_Put.aspx?CID=" & CID & "&BorrowID=" & db_rs.Rows(i).Item("Sequence") & "',270,360)"
                            Else
                                tNa.InnerText = "-"
                            End If
                        Else
                            tNa.InnerText = "归还"
                            tNa.HRef = "javascript:fOtdo('Ret&" & db_rs.Rows(i).Item("borrowid") & "')"
                        End If
                        .Cells(7).Controls.Add(tNa)
                        .Cells(7).HorizontalAlign = HorizontalAlign.Center
                    End With
                    j = j + 1
                    If j = 10 Then
                        Exit For
                    End If
                Next
            Case "zwmb"
                For i = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(j)

                        '显示图标
                        Img = New HtmlImage
                        With CType(Img, HtmlImage)
                            .Height = 16
                            .Width = 16
                            ' A "^" suffix marks the synthetic parent row inserted in Page_Load. A
                            ' "#" suffix marks a subfolder, whose type text and size cells are
                            ' overwritten.
                            If db_rs.Rows(i).Item("Suffix").ToString.IndexOf("^"c) = 0 Then
                                .Src = "..\images\UP1LVL.GIF"
                            Else
                                If db_rs.Rows(i).Item("Suffix").ToString.IndexOf("#"c) = 0 Then
                                    Me.DGrid.Items(j).Cells(1).Text = "目录"
                                    Me.DGrid.Items(j).Cells(2).Text = ""
                                End If
                                .Src = Me.GARRAVEX.GetSufImgPath(db_rs.Rows(i).Item("Suffix"), 0, 0, 0, 0, 16, False)
                            End If
                        End With
                        .Cells(0).Controls.Add(Img)

                        Img = New HtmlGenericControl
                        CType(Img, HtmlGenericControl).InnerText = db_rs.Rows(i).Item("Subject")
                        .Cells(0).Controls.Add(Img)

                        tNa = New HtmlAnchor
                        ' Both folder links post "Into&<id>" through fNtdo, which Page_Load turns
                        ' into the folder to list. Other rows get a link that passes the ID to
                        ' fMtdo.
                        If db_rs.Rows(i).Item("Suffix").ToString.IndexOf("#"c) = 0 Then
                            tNa.InnerText = "进入下级目录"
                            tNa.HRef = "javascript:fNtdo('Into&" & db_rs.Rows(i).Item("ID") & "')"
                        ElseIf db_rs.Rows(i).Item("Suffix").ToString.IndexOf("^"c) = 0 Then
                            tNa.InnerText = "返回上级目录"
                            tNa.HRef = "javascript:fNtdo('Into&" & db_rs.Rows(i).Item("ID") & "')"
                        Else
                            tNa.InnerText = "套用"
                            tNa.HRef = "javascript:fMtdo('" & db_rs.Rows(i).Item("ID") & "')"
                        End If
                        .Cells(3).Controls.Add(tNa)
                        .Cells(3).HorizontalAlign = HorizontalAlign.Center
                    End With
                    j = j + 1
                    If j = 10 Then
                        Exit For
                    End If
                Next
            Case "jkjl", "lrjl"
                For i = DGrid.CurrentPageIndex * 10 To db_count - 1
                    ' Column 3 holds the quantity on both the jkjl and lrjl cards.
                    DGrid.Items(j).Cells(3).HorizontalAlign = HorizontalAlign.Center
                    j = j + 1
                    If j = 10 Then
                        Exit For
                    End If
                Next
            Case "lswj"
                For i = DGrid.CurrentPageIndex * 10 To db_count - 1
                    With DGrid.Items(j)
                        .Cells(0).Style.Add("word-break", "break-all")
                        I_Control = New HtmlImage
                        With CType(I_Control, HtmlImage)
                            .Height = 16
                            .Width = 16
                            .Src = Me.GARRAVEX.GetSufImgPath(db_rs.Rows(i).Item("Suffix"), 0, 0, 0, 0, 16, False)
                        End With
                        .Cells(0).Controls.Add(I_Control)

                        stri = CStr(db_rs.Rows(i).Item("Subject"))
                        ' Version subjects are cut at 20 characters instead of 40.
                        btr = Strings.Left(stri, 20)
                        If stri <> btr Then
                            btr = btr & "……"
                        End If
                        tNa = New HtmlAnchor
                        tNa.InnerText = btr & db_rs.Rows(i).Item("Suffix").ToString.ToLower

                        tNa.Title = stri
                        ' Reads the version by its row ID as Sequence, with CID fixed to -1.
                        tNa.HRef = "../File/ReadFile.aspx?SV=" & cnn.DataSource & _
                            "&DB=" & cnn.Database & "&CID=-1" & "&Sequence=" & db_rs.Rows(i).Item("ID")

                        ' Suffixes found by substring search in this list open through
                        ' dialogArguments.open in an onclick; others follow the plain ReadFile
                        ' link.
                        If ".html.gif.ico.mht.gd.sep.lst.bat.xml.png.vb.cs.xml.docx".IndexOf(db_rs.Rows(i).Item("Suffix").ToString.ToLower) > -1 Then
                            tNa.Attributes.Add("onclick", "dialogArguments.open('" & tNa.HRef & "')")
                            tNa.HRef = ""
                            tNa.Style.Add("CURSOR", "hand")
                        End If
                        .Cells(0).Controls.Add(tNa)


                        tSp = New HtmlGenericControl("span")
                        With CType(tSp, HtmlContainerControl)
                            iLng = db_rs.Rows(i).Item("Size")
                            If iLng < 1024 Then
                                .InnerText = " (" & iLng & " Byte)"
                            ElseIf iLng < 1024 * 1024 Then
                                .InnerText = "(" & CStr(Math.Round(iLng / 1024, 2)) & " KB)"
                            ElseIf iLng < 2147483647 Then
                                .InnerText = "(" & CStr(Math.Round(iLng / 1048576, 2)) & " MB)"
                            Else
                                .InnerText = "(" & CStr(Math.Round(iLng / 1073741824, 2)) & " GB)"
                            End If

                        End With
                        .Cells(0).Controls.Add(tSp)

                        ' Same RightCode test that gates the version delete in Page_Load.
                        If (Grt.RightCode And 1024) > 0 Or (Grt.RightCode And 2048) > 0 Then

                            tNa = New HtmlAnchor
                            tNa.InnerText = "删除"
                            tNa.HRef = "javascript:fOtdo(" & db_rs.Rows(i).Item("ID") & ")"
                            .Cells(4).Controls.Add(tNa)
                        Else
                            .Cells(4).Text = "-"
                        End If
                        .Cells(4).HorizontalAlign = HorizontalAlign.Center
                    End With
                    j = j + 1
                    If j = 10 Then
                        Exit For
                    End If
                Next
        End Select
    End Sub

    Private Sub nextp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nextp.Click
        Dim I As Int16
        I = CInt(nowno.Text) - 1
        '加1后小于最大页数则加1后跳转,否则跳转到最大页数，即停留在最后一页
        If I + 1 < DGrid.PageCount Then
            DGrid.CurrentPageIndex = I + 1
        Else
            DGrid.CurrentPageIndex = I
            Response.Write("<script>alert('已经是末页');</script>")
        End If
        end_Click()
    End Sub

    Private Sub lastp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lastp.Click
        '正常情况下总页数减1即为最后一页
        DGrid.CurrentPageIndex = DGrid.PageCount - 1
        end_Click()
    End Sub

    Private Sub upp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upp.Click
        '分页中只有第一页是特例，减1后即为上一页
        Dim I As Int16
        '减1后即前一页
        I = CInt(nowno.Text) - 1
        If I > 0 Then
            DGrid.CurrentPageIndex = I - 1
        Else
            DGrid.CurrentPageIndex = I
            Response.Write("<script>alert('已经是首页');</script>")
        End If
        end_Click()
    End Sub

    Private Sub homep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles homep.Click
        DGrid.CurrentPageIndex = 0
        end_Click()
    End Sub

    ''' <summary>
    ''' Text that is not a number, or does not fit Int16, leaves gp at 0 through the empty Catch. An
    ''' out-of-range or bad entry falls back to the current page, clamped to the last page. For
    ''' example "abc" keeps the current page, and "9" with 3 pages does the same.
    ''' </summary>
    Private Sub go_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles go.Click
        SetPageNoCache()
        Dim gp As Int16 = 0
        Try
            gp = CInt(TBno.Text)
        Catch ex As Exception

        End Try

        If gp <= DGrid.PageCount And gp > 0 Then
            DGrid.CurrentPageIndex = gp - 1
        Else
            DGrid.CurrentPageIndex = CInt(nowno.Text) - 1
            If DGrid.CurrentPageIndex >= DGrid.PageCount Then
                DGrid.CurrentPageIndex = DGrid.PageCount - 1
            End If
        End If
        end_Click()
    End Sub

    ''' <summary>
    ''' Page_Load runs before these click handlers and has already set DataSource, so rebinding here
    ''' applies the new page index. AddLink must follow DataBind because it writes into the freshly
    ''' created items.
    ''' </summary>
    Private Sub end_Click()
        '显示当前页
        nowno.Text = DGrid.CurrentPageIndex + 1
        TBno.Text = nowno.Text
        'DGrid' 绑定数据源
        DGrid.DataBind()
        AddLink()
    End Sub

    ''' <summary>
    ''' Closes the connection taken from clPub when the request ends.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub
End Class
