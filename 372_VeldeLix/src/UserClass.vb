' Builds and edits Excel print templates and fills them with database records for printing.
' Cls_QuatatixRpt.StarRpt opens a template and reads a comma-separated description from the
' comment in the first cell of its named range. It then loads the tables through GetRS and fills
' the sheet with WriteRsmc (one block per record) or WriteRssg (a header plus a paged list), and
' can print every block. Cls_SetRpt.Start opens or creates a template in a visible Excel and docks
' a tool form into it; closing that form saves the workbook, queues an upload WorkerItem and
' records its key in itemProcS. isHasOpen consults that shared table before an item is touched,
' and TimerR polls window handles each second, dropping the itemProcS entry of a window that has
' gone.
Option Strict Off
Imports BraneRa
Imports System.Threading
Imports System.Runtime.InteropServices

Public Module UserClass
    ''' <summary>
    ''' Kinds of queued work; Cls_SetRpt queues its template upload as upData.
    ''' </summary>
    Public Enum workDo
        Open
        Down
        upData
        upChange
        PrintIng
        writePrint
    End Enum

    Public Enum ColState
        Main
        Find
        Tree
    End Enum

    ''' <summary>
    ''' Shared registry of items being processed; isHasOpen only tests its keys. Cls_SetRpt adds a
    ''' string key built from DB and CID with a DBNull value, while TimerR looks up and removes
    ''' entries keyed by an integer window handle and treats the value as a WorkerItem.
    ''' </summary>
    Public itemProcS As New Hashtable

    ''' <summary>
    ''' Shows a notice and returns True when the key is already registered in itemProcS; otherwise
    ''' the function ends without a Return and yields the Boolean default False, so the caller may
    ''' go ahead.
    ''' </summary>
    Public Function isHasOpen(ByVal HasOpen As String, ByVal Title As String) As Boolean
        If itemProcS.ContainsKey(HasOpen) Then
            MessageBox.Show("该条目正在处理中,不能实现此操作", Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Singly linked node holding one window handle; TimerR chains these behind a sentinel node.
    ''' </summary>
    Public Class TheLink
        Private iNum As Integer
        Private iNext As TheLink
        Public Sub New(Optional ByVal Hwnd As Integer = 0)
            iNum = Hwnd
        End Sub
        Public ReadOnly Property Num() As Integer
            Get
                Num = iNum
            End Get
        End Property
        Public Property theNext() As TheLink
            Get
                theNext = iNext
            End Get
            Set(ByVal value As TheLink)
                iNext = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Timer that watches a list of window handles. The list starts with a sentinel node whose
    ''' handle is 0, so AddHwnd and DelHwnd never special-case an empty head, and Hwnd_End always
    ''' points at the last node, which is the sentinel itself while the list is empty.
    ''' </summary>
    Public Class TimerR
        Inherits System.Timers.Timer
        Private Hwnd_Begin As TheLink
        Private Hwnd_End As TheLink
        Public Sub New()
            MyBase.New()
            Hwnd_Begin = New TheLink()
            ' Polls once a second; the timer stays off until the first handle is added.
            MyBase.Interval = 1000
            MyBase.Enabled = False
            Hwnd_End = Hwnd_Begin
        End Sub
        Public ReadOnly Property HwndLink() As TheLink
            Get
                ' Skips the sentinel, so Nothing means no handle is being watched.
                HwndLink = Hwnd_Begin.theNext
            End Get
        End Property

        Public Sub AddHwnd(ByVal Hwnd As Integer)
            If Hwnd = 0 Then Hwnd = 0
            ' Appends at the tail and starts the timer, so adding the first handle switches
            ' polling on; a handle added twice gets two nodes.
            Dim myHwnd As New TheLink(Hwnd)
            Hwnd_End.theNext = myHwnd
            Hwnd_End = myHwnd
            If Not MyBase.Enabled Then MyBase.Start()
        End Sub

        Public Function DelHwnd(ByVal Hwnd As Integer) As Boolean
            ' Walks from the sentinel so the node before each candidate is at hand for unlinking.
            ' Only the first node with a matching handle is removed, and the function returns its
            ' default False when none matches.
            Dim ptthd As TheLink = Hwnd_Begin
            Do While ptthd.theNext IsNot Nothing
                If ptthd.theNext.Num = Hwnd Then
                    ptthd.theNext = ptthd.theNext.theNext
                    ' If the tail carries the removed handle, the tail moves back to the
                    ' predecessor so later AddHwnd calls still append at the end.
                    If Hwnd_End.Num = Hwnd Then
                        Hwnd_End = ptthd
                    End If
                    DelHwnd = True
                    Exit Do
                End If
                ptthd = ptthd.theNext
            Loop
            ' Once only the sentinel remains, polling stops, whether or not this call removed a
            ' node.
            If Hwnd_Begin.theNext Is Nothing Then
                MyBase.Stop()
            End If
        End Function

        ''' <summary>
        ''' Raised on a thread-pool thread, since no SynchronizingObject is set. For the first
        ''' handle whose window no longer exists, it unlinks the handle, calls NextPaused on the
        ''' WorkerItem stored under that handle in itemProcS and drops the entry.
        ''' </summary>
        Private Sub TimerR_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles MyBase.Elapsed
            Dim tthd As TheLink = CType(sender, TimerR).HwndLink
            Dim Hwnd As Integer
            Do While tthd IsNot Nothing
                Hwnd = tthd.Num
                If AToMod.IsWindow(Hwnd) = 0 Then
                    CType(sender, TimerR).DelHwnd(Hwnd)

                    CType(itemProcS.Item(Hwnd), WorkerItem).NextPaused()
                    itemProcS.Remove(Hwnd)

                    ' Only one dead handle is handled per tick; any others are picked up on later
                    ' ticks a second apart.
                    Exit Do
                End If
                tthd = tthd.theNext
            Loop

        End Sub
    End Class

    '更新统计后，回写主从表记录统计信息
    Public Class Cls_QuatatixRpt
        ''' <summary>
        ''' Fills an Excel template with records and prints it. Callers set SV, DB, FileName,
        ''' RptTag, StarRs and optionally IfPrtAll before StarRpt, which may override IfPrtAll from
        ''' the description or the tag; all fields below are per instance and carry over between
        ''' calls.
        ''' </summary>
        Private m_sSV As String
        Private m_sDB As String

        Private iIfPrtAll As Boolean
        Private iFileName As String

        Private iRptTag As String
        ''' <summary>
        ''' The selected records: printed as one table, or used as a list of IDs whose detail tables
        ''' GetRS loads.
        ''' </summary>
        Private iStarRs As DataTable
        ''' <summary>
        ''' Holds the tables to print, one per block; cleared at the start of each StarRpt.
        ''' </summary>
        Private sDaSet As New DataSet
        Private TempCmt As Excel.Comment

        ''' <summary>
        ''' Number of header rows at the top of the template range, taken from field 7 of the
        ''' description.
        ''' </summary>
        Private HeadCount As Short
        ''' <summary>
        ''' Detail lines per printed page for WriteRssg; field 10 of the description, or 10 when
        ''' that field is missing or zero.
        ''' </summary>
        Private gPrintPageLineCount As Short
        ''' <summary>
        ''' Set once the user agrees to print a multi-block job, and stays set for later StarRpt
        ''' calls on this instance.
        ''' </summary>
        Private CanPrintAll As Boolean

        ''' <summary>
        ''' Ac buffers up to Mx+1 rows by My+1 columns of cell values, so WriteRssg writes whole
        ''' blocks through one Value2 assignment instead of cell by cell. Scom and Arclr index up to
        ''' the template's column count, so a template may have at most My columns.
        ''' </summary>
        Const Mx As Integer = 100
        Const My As Integer = 30
        Dim Ac(Mx, My) As Object '体范围

        ''' <summary>
        ''' Ad is the number of rows held in Ac, with row Ad-1 being the one filled; Ae is the
        ''' ExRange row where Ac row 0 will land.
        ''' </summary>
        Dim Ad As Long
        Dim Ae As Long

        ''' <summary>
        ''' Per-column field marker read from the first detail row, indexed from 1 by column number;
        ''' a column with an empty entry gets the buffer's empty strings.
        ''' </summary>
        Dim Scom(My) As String

        ''' <summary>
        ''' Last fetcher GetRS used; it is reused while the requested kind matches its type and
        ''' replaced otherwise.
        ''' </summary>
        Private cGetInfo As AToMod.ClsTo_Xot

        Public WriteOnly Property SV() As String
            Set(ByVal Value As String)
                m_sSV = Value
            End Set
        End Property

        Public WriteOnly Property DB() As String
            Set(ByVal Value As String)
                m_sDB = Value
            End Set
        End Property

        Public WriteOnly Property IfPrtAll() As Boolean
            Set(ByVal value As Boolean)
                iIfPrtAll = value
            End Set
        End Property

        Public Property FileName() As String
            Get
                FileName = iFileName
            End Get
            Set(ByVal value As String)
                iFileName = value
            End Set
        End Property

        Public WriteOnly Property RptTag() As String
            Set(ByVal value As String)
                iRptTag = value
            End Set
        End Property

        Public Property StarRs() As DataTable
            Get
                StarRs = iStarRs
            End Get
            Set(ByVal value As DataTable)
                iStarRs = value
            End Set
        End Property

        '清除部分数组
        Private Sub Arclr(ByVal k As Short)
            ' Resets columns 0 to k of every buffer row to empty strings so values from the
            ' previous block do not reappear in the next.
            Dim L, m As Short
            For L = 0 To Mx
                For m = 0 To k
                    Ac(L, m) = ""
                Next
            Next
        End Sub
        '输出到excel表
        Function Puthc(ByVal wid As Integer, ByVal ExRange As Excel.Range) As Short
            ' Writes the buffered rows to ExRange from row Ae, over columns A to the wid-th
            ' column, and returns 1 so the caller restarts its row counter. Ad is one past the
            ' last filled row here, so the span is Ad-1 rows: with Ae 4 and Ad 101 it writes rows
            ' 4:103, the 100 rows held in Ac(0..99). Past 26 columns the end name gets two
            ' letters, e.g. wid 28 gives AB.
            Dim hc1 As Excel.Range
            If wid < 27 Then
                hc1 = ExRange.Range("A" & Ae & ":" & Chr(64 + wid) & Ae + Ad - 2)
            Else
                hc1 = ExRange.Range("A" & Ae & ":" & "A" & Chr(64 + wid - 26) & Ae + Ad - 2)
            End If
            ' Excel writes only the part of the array that fits the range, so the unused buffer
            ' rows stay out of the sheet.
            hc1.Value2 = Ac
            Puthc = 1
            Arclr(wid)
        End Function

        ''' <summary>
        ''' Dispatches on the table kind named in the template description and returns the rows for
        ''' record tCID from m_sSV and m_sDB. An unknown kind returns Nothing. For the fetchers kept
        ''' in cGetInfo, a new instance is made only when the kind changes, so repeated calls for
        ''' one kind reuse one object.
        ''' </summary>
        Public Function GetRS(ByVal PassStr As String, ByVal tCID As Integer) As DataTable
            Select Case PassStr
                Case "CATALOG", "NOTABLE"
                    cGetCa.CID = tCID
                    GetRS = cGetCa.GetCatalog(m_sSV, m_sDB, Nothing)
                Case "CATEGORY"
                    cOpenCa.CID = tCID
                    GetRS = cOpenCa.OpenCategory(m_sSV, m_sDB, Nothing)
                Case "MAILTO"
                    If Not TypeOf cGetInfo Is ClassTo_G.Cls_GetMailto Then cGetInfo = New ClassTo_G.Cls_GetMailto
                    cGetInfo.CID = tCID
                    GetRS = CType(cGetInfo, ClassTo_G.Cls_GetMailto).GetMailto(m_sSV, m_sDB, Nothing)
                Case "BORROW"
                    If Not TypeOf cGetInfo Is ClassTo_G.Cls_GetBorrow Then cGetInfo = New ClassTo_G.Cls_GetBorrow
                    cGetInfo.CID = tCID
                    GetRS = CType(cGetInfo, ClassTo_G.Cls_GetBorrow).GetBorrow(m_sSV, m_sDB, Nothing)
                Case "PAPERS"
                    If Not TypeOf cGetInfo Is ClassTo_G.Cls_GetPapers Then cGetInfo = New ClassTo_G.Cls_GetPapers
                    cGetInfo.CID = tCID
                    GetRS = CType(cGetInfo, ClassTo_G.Cls_GetPapers).GetPapers(m_sSV, m_sDB, Nothing)
                Case "HISTORY"
                    If Not TypeOf cGetInfo Is ClassTo_G.Cls_GetHistory Then cGetInfo = New ClassTo_G.Cls_GetHistory
                    cGetInfo.CID = tCID
                    GetRS = CType(cGetInfo, ClassTo_G.Cls_GetHistory).GetHistory(m_sSV, m_sDB, Nothing)
                Case "DAYBOOK"
                    If Not TypeOf cGetInfo Is ClassTo_G.Cls_GetDaybook Then cGetInfo = New ClassTo_G.Cls_GetDaybook
                    cGetInfo.CID = tCID
                    GetRS = CType(cGetInfo, ClassTo_G.Cls_GetDaybook).GetDaybook(m_sSV, m_sDB, Nothing)
                Case "GOODSIN"
                    If Not TypeOf cGetInfo Is ClassTo_G.Cls_GetGoodsIn Then cGetInfo = New ClassTo_G.Cls_GetGoodsIn
                    cGetInfo.CID = tCID
                    GetRS = CType(cGetInfo, ClassTo_G.Cls_GetGoodsIn).GetGoodsIn(m_sSV, m_sDB, Nothing)
                Case "GOODSOUT"
                    If Not TypeOf cGetInfo Is ClassTo_G.Cls_GetGoodsOut Then cGetInfo = New ClassTo_G.Cls_GetGoodsOut
                    cGetInfo.CID = tCID
                    GetRS = CType(cGetInfo, ClassTo_G.Cls_GetGoodsOut).GetGoodsOut(m_sSV, m_sDB, Nothing)
                Case "FILES_EXT"
                    If Not TypeOf cGetInfo Is ClassTo_G.Cls_GetFileList Then cGetInfo = New ClassTo_G.Cls_GetFileList
                    cGetInfo.CID = tCID
                    GetRS = CType(cGetInfo, ClassTo_G.Cls_GetFileList).GetFileList(m_sSV, m_sDB, Nothing)
                Case Else
                    Return Nothing
            End Select

        End Function

        '联合分析每页行数数据表，分割数据写文后返回
        Private Sub WriteRsmc(ByVal rsSub As DataTable, _
                              ByVal ExRange As Excel.Range, _
                              ByVal ExcelWS As Excel.Worksheet, _
                              ByVal ExcelA As Excel.Application)
            ' Prints one copy of the template block per row of rsSub, stacked down the sheet.
            ' Block kx covers rows kx*RowSL+1 to kx*RowSL+RowSL; with a 20-row template the third
            ' record fills rows 41:60. A cell whose comment starts with C is filled from the rsSub
            ' column named by the comment text after its first two characters.
            Dim str As String
            Dim i, j, kx As Short
            Dim kxpage As Short
            Try
                Dim RowSL As Short = ExRange.Rows.Count
                ' Blocks are addressed from row 1 and column A, so the template is taken to start
                ' at A1; the end column is built as a single letter, which covers up to 26
                ' columns.
                Dim EndColChar As String = Chr(ExRange.Columns.Count + 64)
                '定义一页范围并写数据  
                ExcelWS.Rows("1:" & RowSL).copy()

                For kx = 0 To rsSub.Rows.Count - 1
                    If kx > 0 Then
                        ' kxpage still holds the previous block's first row here, so the paste
                        ' lands right below that block.
                        ExcelWS.Range("A" & CStr(kxpage + RowSL)).Select()
                        ExcelWS.Paste()
                    End If
                    kxpage = kx * RowSL + 1
                    ExRange = ExcelWS.Range("A" & CStr(kxpage) & ":" & EndColChar & CStr(kxpage + RowSL - 1))

                    With ExRange
                        For i = 1 To ExRange.Rows.Count
                            For j = 1 To ExRange.Columns.Count
                                TempCmt = ExRange.Cells(i, j).comment
                                If TempCmt IsNot Nothing Then
                                    str = TempCmt.Text
                                    If str.IndexOf("C"c) = 0 Then
                                        str = str.Substring(2)
                                        If rsSub.Columns.IndexOf(str) > -1 Then
                                            ' DBNull becomes an empty string so the cell is blank.
                                            Dim tsub = IIf(rsSub.Rows(kx).Item(str) Is System.DBNull.Value, "", rsSub.Rows(kx).Item(str))
                                            ' Int64 values are narrowed with CInt. A value outside
                                            ' the Int32 range throws, and the Catch below
                                            ' passes the error on to StarRpt.
                                            If tsub.GetType().Name.ToLower() = "int64" Then
                                                .Cells(i, j).value = CInt(tsub)
                                            Else
                                                .Cells(i, j).value = tsub
                                            End If
                                        End If
                                    End If

                                End If
                            Next j
                        Next i
                    End With

                    ' A page break follows every block unless RptTag is CONT, where blocks run on
                    ' across pages.
                    If iRptTag.ToUpper <> "CONT" Then
                        '分页
                        ExcelWS.HPageBreaks.Add(ExcelWS.Range("A" & CStr(kxpage + RowSL)))
                    End If

                Next kx

                ' Ends copy mode and leaves the selection at A1.
                ExcelA.CutCopyMode = False
                ExcelWS.Cells(1, 1).select()

            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Expands rsSub into a printable list: each row becomes a heading row with only ID, PID
        ''' and Subject. When its Suffix starts with #, the rows OpenCategory returns for its ID
        ''' follow it, copying the non-null columns both tables share. sthID receives each heading's
        ''' 1-based position for bolding: rows A (with three children) and B give A, three children,
        ''' B and sthID = {1, 5}.
        ''' </summary>
        Private Function Get_CONT(ByRef sthID() As Short, ByVal rsSub As DataTable) As DataTable
            Dim i, ix, kx As Short
            Dim rsCont As DataTable
            Dim rowSubs As DataRow
            Dim StrCName As String
            Try
                ' One slot per source row; with no rows the array becomes empty.
                ReDim Preserve sthID(rsSub.Rows.Count - 1)

                Get_CONT = rsSub.Clone

                For kx = 0 To rsSub.Rows.Count - 1
                    '行拷贝
                    With rsSub.Rows(kx)

                        rowSubs = Get_CONT.NewRow
                        rowSubs.Item("ID") = .Item("ID")
                        rowSubs.Item("PID") = .Item("PID")
                        rowSubs.Item("Subject") = .Item("Subject")
                        Get_CONT.Rows.Add(rowSubs)
                        sthID(kx) = Get_CONT.Rows.Count

                        If .Item("Suffix").ToString.IndexOf("#"c) = 0 Then
                            cOpenCa.CID = .Item("ID")
                            rsCont = cOpenCa.OpenCategory(m_sSV, m_sDB, Nothing)
                            For ix = 0 To rsCont.Rows.Count - 1
                                rowSubs = Get_CONT.NewRow
                                For i = 0 To rsCont.Columns.Count - 1
                                    StrCName = rsCont.Columns(i).ColumnName
                                    If Get_CONT.Columns.Contains(StrCName) Then
                                        If rsCont.Rows(ix).Item(i) IsNot System.DBNull.Value Then
                                            rowSubs.Item(StrCName) = rsCont.Rows(ix).Item(i)
                                        End If
                                    End If
                                Next i
                                Get_CONT.Rows.Add(rowSubs)
                            Next ix
                        End If
                    End With
                Next
            Catch ex As Exception
                ' On failure the rows built so far are kept and returned.
                MessageBox.Show(Err.Description & Err.Erl)
            End Try
            ' An empty result falls back to the untouched rsSub.
            If Get_CONT.Rows.Count > 0 Then
                Return Get_CONT
            Else
                Return rsSub
            End If
        End Function

        ''' <summary>
        ''' Builds the GBDA list from GetCataData for the main record in rsMain row 0. Group rows
        ''' (Suffix starting with #) are split at the first separator in Subject into Tier_Sequence
        ''' and Subject, and other rows are copied cell by cell. Blank rows go between groups: unRow
        ''' after a group of the main record, downRow after any other, and unRow more at the end
        ''' when the last group is the main record's. sthID collects the 1-based positions of the
        ''' main record's group rows.
        ''' </summary>
        Public Function Get_GBDA(ByRef sthID() As Short, _
                                  ByVal unRow As Short, ByVal downRow As Short, _
                                  ByVal rsMain As DataTable, _
                                  ByVal rsSub As DataTable) As DataTable
            Dim PID As Integer
            Dim ApGa As New ClassTo_G.Cls_GetCataData
            Dim kx, Pos, j, i As Short
            Dim PIDGrp As Integer
            Dim RsCata As DataTable
            Dim GbdaRS As DataTable
            Dim rowSubs As DataRow
            Try
                PID = CInt(rsMain.Rows(0).Item("ID"))
                ApGa.CID = PID
                RsCata = ApGa.GetCataData(m_sSV, m_sDB, Nothing)
                GbdaRS = RsCata.Clone
                ' The clone holds no rows yet, so its Tier_Sequence column can still change type;
                ' it takes Suffix's type so it can hold the text cut from Subject.
                GbdaRS.Columns("Tier_Sequence").DataType = GbdaRS.Columns("Suffix").DataType

                For kx = 0 To RsCata.Rows.Count - 1
                    '行拷贝
                    With RsCata.Rows(kx)
                        rowSubs = GbdaRS.NewRow
                        ' i is the 1-based position the row about to be added will take, counting
                        ' inserted blanks. With unRow 2: group A of PID lands at 1 and a child at
                        ' 2; group B then gets two blanks at 3 and 4 and lands at 5, so sthID is
                        ' {1, 5}.
                        i = i + 1
                        If .Item("Suffix").ToString.IndexOf("#"c) = 0 Then
                            If PIDGrp > 0 Then
                                If PIDGrp = PID Then
                                    For j = 0 To unRow - 1
                                        GbdaRS.Rows.Add(GbdaRS.NewRow())
                                    Next j
                                    i = i + unRow
                                Else
                                    For j = 0 To downRow - 1
                                        GbdaRS.Rows.Add(GbdaRS.NewRow())
                                    Next
                                    i = i + downRow
                                End If
                            End If
                            PIDGrp = .Item("PID")
                            If PIDGrp = PID Then
                                ReDim Preserve sthID(Pos)
                                sthID(Pos) = i
                                Pos += 1
                            End If

                            j = .Item("Subject").ToString.IndexOf("、"c)
                            If j > -1 Then
                                rowSubs.Item("Tier_Sequence") = .Item("Subject").ToString.Substring(0, j)
                                ' A group whose prefix equals this literal resets PIDGrp to 0, so
                                ' no blank rows are added before the next group, or at the end if
                                ' it is last.
                                If rowSubs.Item("Tier_Sequence") = "九" Then
                                    PIDGrp = 0
                                End If
                                rowSubs.Item("Subject") = .Item("Subject").ToString.Substring(j + 1)
                            Else
                                rowSubs.Item("Subject") = .Item("Subject")
                            End If

                        Else
                            For j = 0 To RsCata.Columns.Count - 1
                                If Not IsDBNull(RsCata.Rows(kx).Item(j)) Then
                                    rowSubs.Item(j) = RsCata.Rows(kx).Item(j)
                                End If
                            Next

                        End If

                        GbdaRS.Rows.Add(rowSubs)
                    End With
                Next
                ' Trailing blank rows follow only when the last group belonged to the main record.
                If PIDGrp = PID Then
                    For j = 0 To unRow - 1
                        GbdaRS.Rows.Add(GbdaRS.NewRow())
                    Next j
                End If

            Catch ex As Exception
                MessageBox.Show(Err.Description & Err.Erl)
            End Try
            ' GbdaRS is Nothing only if the failure came before the clone; rsSub is then returned
            ' unchanged.
            If GbdaRS IsNot Nothing Then
                Return GbdaRS
            Else
                Return rsSub
            End If
        End Function

        '联合分析每页行数数据表，分割数据写文后返回
        Private Sub WriteRssg(ByVal rsMain As DataTable, _
            ByVal rsSub As DataTable, _
              ByVal ExRange As Excel.Range, _
              ByVal ExcelWS As Excel.Worksheet, _
              ByVal ExcelA As Excel.Application)
            ' Fills the list layout: header cells from rsMain row 0, then one template detail row
            ' per rsSub row, grown to whole pages with a page break and a bottom line after each
            ' page. Detail values are gathered in Ac and written through Puthc in blocks of Mx
            ' rows. CONT and GBDA tags first reshape rsSub and mark heading rows, which are bolded
            ' at the end, and all comments are cleared afterwards so the field markers do not
            ' print.
            Dim AllPage, i, j, c As Short
            Dim jNo As Short
            Dim sth, k As Short
            Dim strField As String
            Dim NotAdd As Short '不打印页码标记
            Dim tValue As Object
            Dim SubsCt As Short
            Dim sthID() As Short
            Try
                With ExRange
                    .WrapText = True
                    ' Header fields are filled only when the template has more than one header
                    ' row.
                    If HeadCount > 1 Then
                        For i = 1 To HeadCount
                            For j = 1 To .Columns.Columns.Count
                                If .Cells(i, j).comment IsNot Nothing Then
                                    TempCmt = .Cells(i, j).comment
                                    strField = TempCmt.Text.Substring(2)
                                    ' Cell (1,1) carries the template description read by StarRpt,
                                    ' not a field name.
                                    If i = 1 And j = 1 Then Continue For '标记号不打印
                                    tValue = IIf(rsMain.Rows(0).Item(strField) Is System.DBNull.Value, "", rsMain.Rows(0).Item(strField))
                                    If tValue.GetType().Name.ToLower() = "int64" Then
                                        .Cells(i, j).value = CInt(tValue)
                                    Else
                                        .Cells(i, j).value = tValue
                                    End If
                                End If
                            Next
                        Next
                    End If

                    ' The tag's first four letters choose a reshaping; GBDA takes its blank-row
                    ' count from the text after the underscore, so GBDA_2 inserts two blank rows
                    ' between groups.
                    If iRptTag.Length > 3 Then
                        Select Case iRptTag.ToUpper.Substring(0, 4)
                            Case "CONT"
                                rsSub = Get_CONT(sthID, rsSub)
                            Case "GBDA"
                                If iRptTag.Split("_"c).Length > 1 Then
                                    i = CShort(Val(iRptTag.Split("_"c)(1)))
                                    rsSub = Get_GBDA(sthID, i, i, rsMain, rsSub)
                                End If
                        End Select
                    End If

                    SubsCt = rsSub.Rows.Count
                    ' Pages needed, rounded up and at least one: 23 rows at 10 per page give 3
                    ' pages.
                    AllPage = IIf(SubsCt Mod gPrintPageLineCount = 0, SubsCt \ gPrintPageLineCount, (SubsCt \ gPrintPageLineCount) + 1)
                    If AllPage = 0 Then AllPage = 1

                    ' The detail row is replicated by doubling. The loop finds the smallest power
                    ' of two not below the total line count; the growing block is then pasted jNo
                    ' times, and k rows more cover the rest. For 30 lines, i reaches 32 and jNo
                    ' ends at 4, so four pastes make 16 rows, and k = 30 - 16 = 14 more rows are
                    ' pasted at HeadCount+17, giving exactly 30.
                    i = 1
                    jNo = 0
                    Do While i < gPrintPageLineCount * AllPage
                        i = i * 2
                        jNo = jNo + 1
                    Loop
                    jNo = jNo - 1

                    k = gPrintPageLineCount * AllPage - i / 2


                    c = 1
                    For j = 0 To jNo - 1
                        .Rows(HeadCount + 1 & ":" & HeadCount + c).Copy()
                        ExRange.Range("A" & HeadCount + c + 1).PasteSpecial( _
                            Excel.XlPasteType.xlPasteAll, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone)
                        c = c * 2
                    Next
                    If k > 0 Then
                        .Rows(HeadCount + 1 & ":" & HeadCount + k).Copy()
                        ExRange.Range("A" & HeadCount + c + 1).PasteSpecial( _
                            Excel.XlPasteType.xlPasteAll, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone)
                    End If

                    ' Every replicated row takes the height of the template's first detail row.
                    .Rows(HeadCount + 2 & ":" & HeadCount + gPrintPageLineCount * AllPage).RowHeight = .Rows(HeadCount + 1).RowHeight

                    For j = 1 To AllPage
                        ' A break after each page's lines; a failure here is reported as a missing
                        ' printer and ends the fill.
                        Try
                            '脱节下行
                            ExcelWS.HPageBreaks.Add(.Range("A" & HeadCount + 1 + j * gPrintPageLineCount))
                        Catch
                            MessageBox.Show("找不到打印机,请试添加一个打印机!", "提示")
                            Exit Sub
                        End Try


                        jNo = HeadCount + j * gPrintPageLineCount

                        ' Borders(9) is the bottom edge of each page's last detail row; it takes
                        ' the style, weight and color of Borders(7), the left edge of column A in
                        ' the last header row.
                        With .Range("A" & CStr(jNo) & ":" & Chr(64 + .Columns.Count) & CStr(jNo)).Borders(9) '获取线条
                            .LineStyle = ExRange.Range("A" & HeadCount).Borders(7).LineStyle
                            .Weight = ExRange.Range("A" & HeadCount).Borders(7).Weight
                            .ColorIndex = ExRange.Range("A" & HeadCount).Borders(7).ColorIndex
                        End With
                    Next

                    ' Reads each column's field marker from the first detail row: its comment
                    ' text, or = when the cell holds a formula, so that row's formula is carried
                    ' into the buffer.
                    For c = 1 To .Columns.Count
                        If .Cells(HeadCount + 1, c).Comment IsNot Nothing Then
                            Scom(c) = .Cells(HeadCount + 1, c).Comment.Text
                        ElseIf Left(.Cells(HeadCount + 1, c).Formula, 1) = "=" Then
                            Scom(c) = "="
                        End If
                    Next

                    ' Buffering starts empty, aimed at the first detail row.
                    Ad = 0
                    Ae = HeadCount + 1
                    Arclr(.Columns.Count)


                    sth = 0
                    NotAdd = 0
                    For i = 1 To SubsCt
                        Ad = Ad + 1
                        ' Ad past Mx means Ac already holds Mx rows; they are written, and
                        ' buffering restarts Mx rows further down with the current record in Ac
                        ' row 0.
                        If Ad > Mx Then   '超过一列则向EXCEL中输出
                            Ad = Puthc(ExRange.Columns.Count, ExRange)
                            Ae = Ae + Mx
                        End If

                        For c = 1 To .Columns.Count  '客户表行中有值的列符合条件才写到EXCEL中
                            If Scom(c) <> "" Then

                                strField = Scom(c).ToUpper
                                Select Case strField
                                    Case "DAYBOOKID"
                                        '忽略此处数据，为了兼容日志列的连接
                                        Continue For
                                    Case "RDYEMA"
                                        ' Page-number column: sth is this record's start page,
                                        ' found by adding the previous record's Pages. Rows before
                                        ' the last show the start page; the last shows start/end.
                                        ' Pages 3, 2 and 4 give 1, 4 and 6/9.
                                        k = IIf(rsSub.Rows(i - 1).Item("Pages") Is DBNull.Value, 0, rsSub.Rows(i - 1).Item("Pages"))
                                        If sth = 0 And k <> 0 Then
                                            sth = 1
                                        Else
                                            sth = sth + NotAdd '按目中变化
                                        End If
                                        If i = SubsCt Then
                                            If k > 0 Then
                                                Ac(Ad - 1, c - 1) = CStr(sth) & "/" & CStr(sth - 1 + k)
                                            ElseIf sth > 0 Then
                                                Ac(Ad - 1, c - 1) = CStr(sth - 1) & "/" & CStr(sth - 1 + k)
                                            Else
                                                Ac(Ad - 1, c - 1) = CStr(sth) & "/" & CStr(sth + k)
                                            End If
                                        Else
                                            Ac(Ad - 1, c - 1) = sth
                                        End If
                                        NotAdd = k

                                    Case "RDSUOYIN"
                                        ' Running index column: the 1-based record number.
                                        Ac(Ad - 1, c - 1) = i
                                    Case "="
                                        ' The buffer overwrites every cell of the row, so the
                                        ' formula of this row is written back as it stands.
                                        Ac(Ad - 1, c - 1) = .Cells(HeadCount + i, c).Formula

                                    Case Else
                                        strField = strField.Substring(2)
                                        If rsSub.Columns.IndexOf(strField) > -1 Then
                                            Ac(Ad - 1, c - 1) = _
                                            IIf(rsSub.Rows(i - 1).Item(strField) Is System.DBNull.Value, "", rsSub.Rows(i - 1).Item(strField))

                                            '在此转换时可能造成排序问题
                                            If Ac(Ad - 1, c - 1).GetType().Name.ToLower() = "int64" Then
                                                Ac(Ad - 1, c - 1) = CInt(Ac(Ad - 1, c - 1))
                                            End If
                                        End If

                                End Select
                            End If
                        Next
                    Next
                    ' Flushes the partial last block; the extra increment makes Puthc's Ad-1 span
                    ' equal the rows held, so 50 buffered rows give Ad 51 and a 50-row write.
                    If Ad > 0 Then
                        Ad = Ad + 1
                        Ad = Puthc(ExRange.Columns.Count, ExRange)  '补写最后内容
                    End If

                    ' Clears the replicated rows beyond the data, up to row 10000 of the range.
                    .Rows(HeadCount + SubsCt + 1 & ":" & 10000).ClearContents()

                    ExcelA.ActiveSheet.Range("A1").Select()


                    ' Bolds the heading rows recorded by Get_CONT or Get_GBDA; their positions
                    ' count from the first detail row.
                    Select Case iRptTag.ToUpper.Split("_"c)(0)
                        Case "CONT"
                            For i = 0 To UBound(sthID)
                                .Rows(HeadCount + sthID(i) & ":" & HeadCount + sthID(i)).Font.FontStyle = "加粗"
                            Next
                        Case "GBDA"
                            If sthID IsNot Nothing Then
                                For i = 0 To UBound(sthID)
                                    .Rows(HeadCount + sthID(i) & ":" & HeadCount + sthID(i)).Font.FontStyle = "加粗"
                                Next
                            End If
                    End Select

                End With
            Catch ex As Exception
                MessageBox.Show(Err.Description & Err.Erl)
                '错误
            End Try

            ' Removes the field markers and the description from the sheet so they do not appear
            ' in the printout.
            ExcelWS.Cells.ClearComments()

        End Sub

        ''' <summary>
        ''' Drives a print job. It opens FileName in a new Excel, checks the description in the
        ''' range's first-cell comment, and decides whether StarRs is printed as one table or as one
        ''' detail table per record. For each table it then reopens the template and fills it; when
        ''' there are several tables, it prints each one after a single confirmation.
        ''' </summary>
        Public Sub StarRpt()
            Dim RowCol As Short
            Dim AllRows As Short
            Dim tmsub As DataTable
            Dim tmMain As DataTable
            Dim tmPart As DataTable
            Dim ExcelA As Excel.Application
            Dim ExcelWB As Excel.Workbook
            Dim ExcelWS As Excel.Worksheet
            Dim ExRange As Excel.Range
            Dim strRpnTitle As String
            Dim i As Integer
            Dim sType As String
            Dim TPage As Short
            Dim TColumn As Short
            Dim RsM As String
            Dim WSub As String
            Dim sRowFile As String
            Dim TempSpecified As String
            Dim PageLevel As Integer
            Dim CountDay As Integer
            Dim strRptDescription() As String

            Try
                '如果存在未关闭的EXCEL进程 关闭。
                PubFun.KillExcel()

                ExcelA = New Excel.Application
                ExcelA.DisplayAlerts = False

                ExcelWB = ExcelA.Workbooks.Open(iFileName)
                ExcelWS = ExcelWB.Worksheets.Item(1)

                ' The template area is the workbook's named range; its top-left column and row and
                ' its size are kept so the range can be rebuilt after each reopen.
                ExRange = ExcelWS.Range("范围")
                RowCol = ExRange.Column
                AllRows = ExRange.Row
                ' Formula on a multi-cell range returns a 1-based 2-D array, so the upper bounds
                ' are the column and row counts.
                TColumn = UBound(ExRange.Formula, 2)  '列大小
                TPage = UBound(ExRange.Formula, 1)    '页行大小
                ExRange.Interior.ColorIndex = 2
                TempCmt = ExRange.Cells(1, 1).comment
                ' Comma-separated fields: 0 page level, 1 CountDay, 2 main table kind, 3 detail
                ' table kind, 5 title, 7 header row count, 8 optional type, 10 lines per page. So
                ' 1,0,CATALOG,CATEGORY,x,Title,y,3,z,w,15 prints CATEGORY rows under a 3-row
                ' header filled from CATALOG, 15 per page. An empty comment leaves the array
                ' Nothing, and the Length check then raises into the Catch.
                If TempCmt.Text <> "" Then
                    strRptDescription = TempCmt.Text.Split(","c)
                End If
                If strRptDescription.Length < 8 Then
                    MsgBox("此文件不是打印模板，请重新设计！", MsgBoxStyle.Information, "打印")
                    ExcelWB.Close()
                    ExcelA.Quit()
                    Exit Sub
                End If

                PageLevel = Val(strRptDescription(0).Trim)

                CountDay = Val(strRptDescription(1).Trim)
                RsM = strRptDescription(2).Trim '主表
                WSub = strRptDescription(3).Trim
                sRowFile = strRptDescription(4).Trim
                strRpnTitle = strRptDescription(5).Trim '报表标题
                TempSpecified = strRptDescription(6).Trim
                HeadCount = CShort(Val(strRptDescription(7).Trim))
                If strRptDescription.Length > 8 Then sType = strRptDescription(8).Trim

                '数据集输出类型判定

                If RsM = "NOTABLE" Then iIfPrtAll = True
                '文档级
                Select Case iRptTag
                    ' The tag can override the print-all choice; for the 卷内 tag, each record gets
                    ' its own detail table when the first record's Suffix starts with #.
                    Case "普通", "从主表"  '文件类
                        iIfPrtAll = True
                    Case "主从表"
                        iIfPrtAll = False
                    Case "卷内"  '巷卷目录时
                        If iStarRs.Rows.Count > 0 Then
                            iIfPrtAll = IIf(iStarRs.Rows(0).Item("Suffix").ToString.IndexOf("#"c) = 0, False, True)
                        End If
                End Select

                ' One table per printed block: the whole StarRs, or a detail table per record
                ' named by its ID, so the main record can be fetched again from the name.
                sDaSet.Tables.Clear()
                If iIfPrtAll Then
                    sDaSet.Tables.Add(iStarRs)   '用设计打印替换的iStarRs
                Else
                    For i = 0 To iStarRs.Rows.Count - 1

                        tmsub = GetRS(WSub, iStarRs.Rows(i).Item("ID"))
                        ' A DataTable can belong to only one DataSet, so it is detached from the
                        ' one it came in before joining sDaSet.
                        tmsub.DataSet.Tables.Remove(tmsub)
                        tmsub.TableName = iStarRs.Rows(i).Item("ID").ToString
                        sDaSet.Tables.Add(tmsub)
                    Next
                End If

                ExcelA.Visible = True

                For i = 0 To sDaSet.Tables.Count - 1

                    ' The template is reopened for every block so each starts from the unfilled
                    ' file; the first pass closes the workbook opened for the checks.
                    ExcelWB.Close()
                    ExcelWB = ExcelA.Workbooks.Open(iFileName)
                    ExcelWS = ExcelWB.Worksheets.Item(1)

                    ' Rebuilds the range from its saved origin and size: column 1, row 1, 8
                    ' columns and 40 rows give A1:H40.
                    ExRange = ExcelWS.Range(Chr(64 + RowCol) & AllRows & ":" & Chr(63 + RowCol + TColumn) & (AllRows + TPage) - 1)
                    ExRange.Interior.ColorIndex = 2

                    ' 0 脱节  1标题    2 单元    3 连续
                    If PageLevel = 0 Then
                        If CountDay = 0 Then
                            tmPart = sDaSet.Tables.Item(i)
                            WriteRsmc(tmPart, ExRange, ExcelWS, ExcelA)
                        Else
                            tmPart = sDaSet.Tables.Item(i)
                            WriteRsmc(tmPart, ExRange, ExcelWS, ExcelA)
                        End If
                    Else

                        If strRptDescription.Length < 11 Then
                            MsgBox("此模板没有设定每页打印的条目数,按默认每页10条目打印输出!")
                            gPrintPageLineCount = 10
                        Else
                            gPrintPageLineCount = CShort(Val(strRptDescription(10).Trim))
                            If gPrintPageLineCount = 0 Then gPrintPageLineCount = 10
                        End If

                        If CountDay = 0 Then
                            ' The table name carries the record ID, which is parsed back to load
                            ' the main record for the header.
                            tmMain = GetRS(RsM, CInt(Val(sDaSet.Tables.Item(i).TableName)))
                            tmPart = sDaSet.Tables.Item(i)

                            ' Rows from the sheet top through the last header row repeat on every
                            ' printed page.
                            ExcelWS.PageSetup.PrintTitleRows = ExcelWS.Rows("1:" & AllRows + HeadCount - 1).Address

                            WriteRssg(tmMain, tmPart, ExRange, ExcelWS, ExcelA)
                        End If
                    End If

                    If tmMain IsNot Nothing Then tmMain.Dispose()
                    If tmPart IsNot Nothing Then tmPart.Dispose()
                    '是否连续打印判断
                    If sDaSet.Tables.Count > 1 Then
                        If i = 0 And CanPrintAll = False Then
                            ' With several blocks the user is asked once, on the first; a No stops
                            ' the loop, and after a Yes each block is printed as soon as it is
                            ' filled.
                            If MessageBox.Show("你选择的打印包含多个打印块，是否开始连续打印？", "打印提示", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
                                Exit For
                            End If
                            CanPrintAll = True
                        End If
                        If CanPrintAll Then ExcelWS.PrintOut(Copies:=1, Collate:=True)
                    End If
                Next

                sDaSet.Dispose()

            Catch
                MessageBox.Show(Err.Description & Err.Erl)
                '错误
                If ExcelA IsNot Nothing AndAlso Not ExcelA.Visible Then
                    ExcelA.Quit()
                    Marshal.ReleaseComObject(ExcelA)
                End If
            End Try

        End Sub

    End Class

    ''' <summary>
    ''' Opens a print template for design in Excel with a tool form docked in it, then saves and
    ''' uploads it when the form closes. Before Start, set SV, DB, cnn, UID, PSW and fPWait, plus
    ''' either CID = -1 with a folder PID for a new template, or PID = -1 with the template's CID
    ''' for an edit.
    ''' </summary>
    Public Class Cls_SetRpt
        '外界接口 调用外面的数据并传入
        Private m_sSV As String
        Private m_sDB As String
        Private m_cnn As SqlClient.SqlConnection
        Private m_iUID As Integer
        Private m_sPSW As String
        Private m_iPID As Integer

        Private m_iCID As Integer

        ''' <summary>
        ''' Becomes ok once a new template's record has been created.
        ''' </summary>
        Private m_sReturnValue As String = ""

        Private m_fPWait As FormWait

        Property SV() As String
            Get
                SV = m_sSV
            End Get
            Set(ByVal Value As String)
                m_sSV = Value
            End Set
        End Property
        Property DB() As String
            Get
                DB = m_sDB
            End Get
            Set(ByVal Value As String)
                m_sDB = Value
            End Set
        End Property
        Property cnn() As SqlClient.SqlConnection
            Get
                cnn = m_cnn
            End Get
            Set(ByVal Value As SqlClient.SqlConnection)
                m_cnn = Value
            End Set
        End Property
        Property UID() As Integer
            Get
                UID = m_iUID
            End Get
            Set(ByVal Value As Integer)
                m_iUID = Value
            End Set
        End Property
        Property PSW() As String
            Get
                PSW = m_sPSW
            End Get
            Set(ByVal Value As String)
                m_sPSW = Value
            End Set
        End Property

        Property PID() As Integer
            Get
                PID = m_iPID
            End Get
            Set(ByVal Value As Integer)
                m_iPID = Value
            End Set
        End Property

        Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value

            End Set
        End Property
        Property ReturnValue() As String
            Get
                ReturnValue = m_sReturnValue
            End Get
            Set(ByVal Value As String)
                m_sReturnValue = Value
            End Set
        End Property
        Property fPWait() As FormWait
            Get
                fPWait = m_fPWait
            End Get
            Set(ByVal Value As FormWait)
                m_fPWait = Value
            End Set
        End Property

        '内部EXCEL数据
        Friend WithEvents ExcelA As Excel.Application = New Excel.ApplicationClass
        ''' <summary>
        ''' ExcelA is created with the instance, so each Cls_SetRpt starts its own Excel; WithEvents
        ''' routes the workbook's BeforeClose and the tool form's closing to handlers in this class.
        ''' </summary>
        Friend WithEvents ExcelWB As Excel.Workbook
        Friend WithEvents fPTool As FormPTool = New FormPTool
        Friend WithEvents ExcelWS As Excel.Worksheet
        Private ExRange As Excel.Range

        ''' <summary>
        ''' Handles of the Excel windows Start found for the template; Proc is the process holding
        ''' them, killed on teardown if still running.
        ''' </summary>
        Private iMainHwnd As Integer
        Private iChilHwnd As Integer
        Private Proc As System.Diagnostics.Process

        ''' <summary>
        ''' Set by xlsDispose so FormClosing does not ask about saving a second time.
        ''' </summary>
        Private isClose As Boolean

        Private tPath As String

        Sub Start()
            Dim txsub As String
            Dim hwd As Integer
            Dim Clow As Short
            Dim Sprocs() As System.Diagnostics.Process
            Dim iTestNo As Integer
            Dim TempDownLoad As Boolean

            ' New and edited templates are both worked on in one fixed file, tempprint.xls under
            ' the startup folder.
            Dim tpathd As String = Application.StartupPath & "\QuatatixTempFile\print"
            IO.Directory.CreateDirectory(tpathd)
            cGetCa.OperationUid = m_iUID
            cGetCa.Password = m_sPSW

            Try

                ' iTestNo records the last step reached; the Catch reports it, with extra detail
                ' for the SaveAs (3) and Open (18) steps.
                iTestNo = 0

                If CID = -1 And PID > 0 Then
                    '新建打印模板

                    iTestNo = 1
                    cGetCa.CID = PID
                    fPTool.mRs = cGetCa.GetCatalog(m_sSV, m_sDB, m_cnn)

                    iTestNo = 2
                    ExcelA.DisplayAlerts = False

                    ExcelWB = ExcelA.Workbooks.Add
                    iTestNo = 3
                    ExcelWB.SaveAs(tpathd & "\tempprint.xls")

                    '1300开始新建excel,注意要起名tempprint

                    iTestNo = 4
                    ExcelWS = ExcelWB.Worksheets.Item(1)
                    iTestNo = 5
                    ' A new template gets a default A1:H40 area, given the range name StarRpt
                    ' looks up and tinted so the designer can see it.
                    ExRange = ExcelWS.Range("A1:H40")
                    iTestNo = 6
                    ExRange.Name = "范围"
                    ExRange.Interior.ColorIndex = 36
                    iTestNo = 7
                    ExcelA.Visible = True

                    iTestNo = 8
                ElseIf PID = -1 And CID > 0 Then
                    '修改打印模板
                    iTestNo = 9
                    cGetCa.CID = m_iCID
                    Dim rsLand = cGetCa.GetCatalog(m_sSV, m_sDB, m_cnn)
                    iTestNo = 10
                    fPTool.txtInput.Text = rsLand.Rows(0).Item("Subject").ToString()
                    iTestNo = 11
                    fPTool.mRs = rsLand
                    fPTool.txtInput.ReadOnly = True

                    iTestNo = 12
                    Dim FileC As New IO.FileInfo(tpathd & "\tempprint.xls")
                    If FileC.Exists Then
                        ' The read-only flag is cleared so the file can be overwritten with the
                        ' downloaded copy.
                        FileC.Attributes = IO.FileAttributes.Normal    ' 去掉只读属性
                    End If
                    Sprocs = Process.GetProcessesByName("Excel")
                    iTestNo = 13
                    ' Kills each Excel process for which FindHwnd changes the handle it is given,
                    ' provided that process's main window handle was nonzero.
                    For Clow = 0 To Sprocs.Length - 1
                        Sprocs(Clow).WaitForInputIdle()
                        hwd = Sprocs(Clow).MainWindowHandle.ToInt32
                        iMainHwnd = hwd
                        PubFun.FindHwnd(hwd, "tempprint", txsub)
                        If iMainHwnd <> hwd And iMainHwnd > 0 Then
                            Sprocs(Clow).Kill()
                        End If
                    Next

                    iTestNo = 14
                    ' FileMode.Create truncates the file first, so when no content is stored it
                    ' stays empty until a new workbook is saved over it below.
                    Dim fs As IO.FileStream = FileC.Open(IO.FileMode.Create)
                    Try
                    Dim cGtF As New ClassTo_G.Cls_GetFileContent
                    cGtF.OperationUid = m_iUID
                    cGtF.Password = m_sPSW
                    cGtF.CID = m_iCID
                    cGtF.ID = 0
                    cGtF.TableName = "files"
                    Dim rsGTf As DataTable

                    rsGTf = cGtF.GetFileContent(m_sSV, m_sDB, m_cnn)
                    Dim xbytes() As Byte

                    iTestNo = 15
                    ' TempDownLoad is set only when a stored file body exists; otherwise a fresh
                    ' template is built as in the new case.
                    If rsGTf IsNot Nothing AndAlso rsGTf.Rows(0).Item("Content") IsNot System.DBNull.Value Then
                        xbytes = CType(rsGTf.Rows(0).Item("Content"), Byte())
                        fs.Position = 0
                        fs.Write(xbytes, 0, xbytes.Length)
                        rsGTf.Dispose()
                        TempDownLoad = True
                    End If

                    iTestNo = 16
                    fs.Flush()
                    Finally
                    fs.Close()
                    End Try

                    ExcelA.DisplayAlerts = False
                    iTestNo = 17
                    If TempDownLoad Then
                        iTestNo = 18
                        ExcelWB = ExcelA.Workbooks.Open(FileC.FullName)
                        iTestNo = 19
                        ExcelWS = ExcelWB.Worksheets.Item(1)
                        iTestNo = 20
                    Else
                        iTestNo = 21
                        '新建打印模板
                        ExcelWB = ExcelA.Workbooks.Add
                        '1300开始新建excel,注意要起名tempprint
                        iTestNo = 22
                        ExcelWB.SaveAs(tpathd & "\tempprint.xls")
                        iTestNo = 23
                        ExcelWS = ExcelWB.Worksheets.Item(1)

                        iTestNo = 24
                        ExRange = ExcelWS.Range("A1:H40")
                        ExRange.Name = "范围"
                        ExRange.Interior.ColorIndex = 36
                        iTestNo = 25
                    End If

                    ExcelA.Visible = True
                Else

                    MessageBox.Show("新建或设计模板失败,父目录或修改的文件不明确,CID为零!")
                    Call xlsDispose()
                    Exit Sub
                End If


                ' Looks for the Excel window now showing the template. A process where FindHwnd
                ' changes the handle and the main handle is nonzero becomes Proc, and one with a
                ' changed handle but no main window is killed; when several match, the last wins.
                Sprocs = Process.GetProcessesByName("Excel")
                iChilHwnd = 0
                For Clow = 0 To Sprocs.Length - 1
                    Sprocs(Clow).WaitForInputIdle()
                    hwd = Sprocs(Clow).MainWindowHandle.ToInt32
                    iMainHwnd = hwd
                    PubFun.FindHwnd(hwd, "tempprint", txsub)
                    If iMainHwnd <> hwd Then
                        If iMainHwnd > 0 Then
                            Proc = Sprocs(Clow)
                            iChilHwnd = hwd
                        Else
                            Sprocs(Clow).Kill()
                        End If
                    End If
                Next

                ' Without a matching window the tool form cannot be docked, so the designer is
                ' torn down.
                If iChilHwnd = 0 Then
                    MessageBox.Show("新建或设计模板失败,请检查是否有多余相关的Excel进程并关闭它!")
                    Call xlsDispose()
                    Exit Sub
                Else
                    Try

                        iTestNo = 26
                        fPTool.ExcelWS = ExcelWS
                        fPTool.Show()

                        iTestNo = 27
                        ' Docks the tool form into Excel's main window by making it a child of
                        ' that window.
                        AToMod.SetParent(fPTool.Handle.ToInt32, Proc.MainWindowHandle.ToInt32)
                    Catch ex As Exception
                        MessageBox.Show(Err.Description, "执行错误")
                        Call xlsDispose()
                        Exit Sub
                    End Try
                End If
            Catch ex As Exception
                Select Case iTestNo
                    Case 3
                        MessageBox.Show("错误号 testNo= " & iTestNo & vbNewLine & Err.Description & vbNewLine & tpathd & "\tempprint.xls" & vbNewLine & "ExcelWB isnoting=" & (ExcelWB Is Nothing))
                    Case 18
                        MessageBox.Show("错误号 testNo= " & iTestNo & vbNewLine & Err.Description & vbNewLine & "该Excel文件已损坏!")
                    Case Else
                        MessageBox.Show("错误号 testNo= " & iTestNo & vbNewLine & Err.Description)
                End Select

                Call xlsDispose()
            End Try

        End Sub

        ''' <summary>
        ''' If the docked window still exists, raises Excel's main window and sends a
        ''' left-button-down message (&amp;H201) to the child handle.
        ''' </summary>
        Public Sub TemPanyShow()
            If AToMod.IsWindow(iChilHwnd) <> 0 Then
                AToMod.SetForegroundWindow(iMainHwnd)
                AToMod.SendMessage(iChilHwnd, &H201, 0, 0)
            End If
        End Sub

        ''' <summary>
        ''' Marks the instance as closing, quits and releases Excel, and kills the process Start
        ''' found if it is still running. It then runs a garbage collection and closes the wait
        ''' form.
        ''' </summary>
        Private Sub xlsDispose()
            '尝试关闭可能的EXCEL

            isClose = True
            ExcelA.Quit()
            Runtime.InteropServices.Marshal.ReleaseComObject(ExcelA)

            If Proc IsNot Nothing Then
                If Not Proc.HasExited Then Proc.Kill()
            End If

            GC.GetGeneration(ExcelA)
            GC.Collect()

            m_fPWait.Close()

        End Sub

        ''' <summary>
        ''' Runs when the tool form closes while a wait form is attached and no teardown has
        ''' happened, and asks whether to save. Yes saves and tears Excel down, creates a file
        ''' record under PID for a new template, and queues an upload of the saved file. No tears
        ''' down without saving, and Cancel keeps the form open; Cancel is offered only while the
        ''' form is not showing a wait cursor.
        ''' </summary>
        Private Sub fPTool_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles fPTool.FormClosing
            '用户编辑完毕选择，回调此过程
            If m_fPWait IsNot Nothing And Not isClose Then
                fPTool.Activate()
                Dim rx As DialogResult = MessageBox.Show("是否保存" & IIf(m_iCID = -1, "新建", "修改") & "的打印模板？", "星河科技提示", IIf(fPTool.UseWaitCursor, MessageBoxButtons.YesNo, MessageBoxButtons.YesNoCancel))

                '用户是否同意修改，并发起处理线程
                Select Case rx
                    Case Windows.Forms.DialogResult.Yes
                        ' The path is read before xlsDispose quits Excel, after which the workbook
                        ' object is no longer usable.
                        tPath = ExcelWB.FullName
                        ExcelWB.Save()
                        xlsDispose()

                        ' A new template first needs a file record in folder PID; its returned id
                        ' becomes m_iCID for the upload.
                        If m_iCID = -1 Then

                            Dim rsA As DataTable
                            Dim rsxa As New ClassTo_A.Cls_AddFile()

                            With rsxa
                                .Kind = 0
                                .Mode = 84
                                .BGQX = 1
                                .QZH = ""
                                .MjID = 5
                                .Emergency = ""
                                .ArchiveNo = ""
                                .Author = BraneRa.AToMod.UInf.gUserCName
                                .Quantity = 0
                                .Pages = 0
                                .Tier = 0
                                .Tier_Sequence = 0
                                .State = 3
                                .Suffix = ".xls"
                                .Size = 0
                                .FileDate = Now
                                .Subject = IIf(fPTool.txtInput.Text.Trim = "", "空", fPTool.txtInput.Text.Trim)
                                .Operation = m_iUID
                                .Password = m_sPSW
                                .ToFolderID = PID

                                rsA = .AddFile(m_sSV, m_sDB, m_cnn)
                            End With

                            If rsA Is Nothing Then
                                MessageBox.Show("新建打印模板失败,可能连接已断或存储过程错误！", "星河提示")
                            Else
                                m_iCID = rsA.Rows(0).Item("id")
                                m_sReturnValue = "ok"
                            End If
                        End If

                        '上传客户表板
                        If m_iCID > 0 Then
                            Dim workItemc As New WorkerItem

                            With workItemc
                                .Finfo = New IO.FileInfo(tPath)
                                .SV = m_sSV
                                .DB = m_sDB
                                .UID = m_iUID
                                .PSW = m_sPSW
                                .wkdo = workDo.upData

                                .Subject = "打印模板"
                                .CID = m_iCID
                                ' The key joins database and template id, so database Arch and id
                                ' 57 give Arch_57|0|0; once it is in itemProcS, isHasOpen refuses
                                ' further work on this template.
                                .Hasopen = DB & "_" & .CID & "|0|0"
                                .Sequence = 0
                                .PID = PID
                                .muchWrite = True
                            End With
                            PWorker.AddWork(workItemc)

                            ' Hashtable.Add raises if the key is already present.
                            itemProcS.Add(workItemc.Hasopen, DBNull.Value)
                        End If

                    Case Windows.Forms.DialogResult.No
                        xlsDispose()
                    Case Windows.Forms.DialogResult.Cancel
                        e.Cancel = True

                End Select

            End If
        End Sub

        Private Sub ExcelWB_BeforeClose(ByRef Cancel As Boolean) Handles ExcelWB.BeforeClose
            ' Passes the workbook's closing on to the tool form's RptClose.
            fPTool.RptClose()
        End Sub
    End Class

End Module
