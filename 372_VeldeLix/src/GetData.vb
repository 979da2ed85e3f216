Imports System.Data.SqlClient
Imports BraneRa.SDataNew1
Imports BraneRa.ClassTo_G
Imports BraneRa.ZaltaTroClass
Imports System.Threading
Partial Public Class GetData : Inherits System.Windows.Forms.UserControl
    Implements BraneRa.AToMod.IObjectSafety
#Region "Windows 窗体设计器生成的代码 "
    Public Sub New()
        MyBase.New()
        ' Windows 窗体设计器所必需的。
        '
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Page size used by GetPageCount, GetIds, Get_From and Get_To. SetRowsNum replaces it, and it
    ''' must stay nonzero because GetPageCount divides by it.
    ''' </summary>
    Private _RowsNum As Integer = 20
    ''' <summary>
    ''' Column definitions, with one row per displayed column carrying ColumnsCName, ColumnsName and
    ''' SortName. GetTableCon loads it lazily, and GetColumns, GetDataFromHtmlTable and Sortable
    ''' read it.
    ''' </summary>
    Private _TableCon As DataTable
    ''' <summary>
    ''' The ordered list of item ids with a Noid position column, built by ADDNoid or ShowList. It
    ''' drives paging and decides which ids GetAllCatData downloads.
    ''' </summary>
    Private _TableTag As DataTable
    ''' <summary>
    ''' Cache of downloaded records. DownaData merges rows into Tables(0), and other methods look
    ''' them up with Select("Id=...").
    ''' </summary>
    Private _AllDataDs As New DataSet
    ''' <summary>
    ''' Guards the re-check and merge in DownaData, so two workers finishing the same Id cannot both
    ''' merge it.
    ''' </summary>
    Private _Lock As New ReaderWriterLock
    Private _CatId As Integer = 5657

    ''' <summary>
    ''' Download objects still running. Workers remove themselves through RemoveThr from other
    ''' threads, so every access goes through SyncRoot.
    ''' </summary>
    Private _ArryThread As New ArrayList
    ''' <summary>
    ''' Copies of cached rows extended with HtmlSubject and HtmlDate. DataToHtmlTable fills it, and
    ''' reDate, GetIco32 and GetColValue read it.
    ''' </summary>
    Private _TableHtml As New DataSet
    ''' <summary>
    ''' Queue for immediate downloads from DownDataNow. Clear sets it to Nothing, and DownDataNow
    ''' recreates it on next use.
    ''' </summary>
    Private MyDownload As New DownloadNow
    ''' <summary>
    ''' Queue for converting already-cached rows into _TableHtml, fed by DsToHtml.
    ''' </summary>
    Private DataToHtml As New DownloadNow
    Private _PageIndex As Integer
    ''' <summary>
    ''' Per-Id caches for GetPath and GetFileExt. Their columns only exist after BindTempTable runs.
    ''' </summary>
    Private _PathTable As New DataTable
    Private _ExtTable As New DataTable
    Private Datet As Date

    ''' <summary>
    ''' Must run before GetPath or GetFileExt is called, because the cache tables have no columns
    ''' until BindTempTable adds them.
    ''' </summary>
    Private Sub GetData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BindTempTable()
    End Sub
#Region "设置初始化数据"
    ''' <summary>
    ''' Adding columns that already exist throws, so this must run only once per control instance.
    ''' </summary>
    Public Sub BindTempTable()
        _PathTable.Columns.Add("Id", GetType(Integer))
        _PathTable.Columns.Add("Path", GetType(String))

        _ExtTable.Columns.Add("Id", GetType(Integer))
        _ExtTable.Columns.Add("Ext", GetType(String))
    End Sub
    ''' <summary>
    ''' 设置每页显示数据
    ''' </summary>
    ''' <param name="Num"></param>
    Public Sub SetRowsNum(ByVal Num As Integer)
        _RowsNum = Num
    End Sub
    ''' <summary>
    ''' 设置目录类别 5657 is Project Catlog ID
    ''' </summary>
    ''' <param name="Id"></param>
    Public Sub SetCatId(ByVal Id As Integer)
        _CatId = Id
    End Sub
    Public Sub SetSerConnect(ByVal Url As String)
        ' The service address is set on the SerConnect member of a new instance, and that instance
        ' is not kept in a field.
        Dim ze As New BraneRa.AToMod.ClsTo_Zot
        ze.SerConnect.Url = Url
    End Sub

    Public Sub SetUsrId(ByVal UId As Integer)
        ' Stores the id in Conn_UserId and copies it into UInf, so both hold the same user.
        Conn_UserId = UId
        BraneRa.AToMod.UInf.UsrID = Conn_UserId
    End Sub
    Public Sub SetUserPsw(ByVal Psw As String)
        Conn_UserPwd = Psw
        BraneRa.AToMod.UInf.UsrPsw = Conn_UserPwd
    End Sub
    Public Sub SetSerSV(ByVal SV As String)
        ' Conn_SvName and Conn_DbName are only read by SetTableTag when _CatId is 0.
        Conn_SvName = SV
    End Sub
    Public Sub SetSerDB(ByVal DB As String)
        Conn_DbName = DB
    End Sub
#End Region

#Region "得到数据信息"
    ''' <summary>
    ''' 得到总页数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPageCount() As String
        ' Rounds up. With 45 ids and 20 per page, 45 \ 20 = 2 and 45 Mod 20 = 5, so the result is
        ' 3. _TableTag must already be set.
        Dim PageCount As Integer = _TableTag.Rows.Count \ _RowsNum
        If _TableTag.Rows.Count Mod _RowsNum > 0 Then
            PageCount += 1
        End If
        Return PageCount.ToString
    End Function
    ''' <summary>
    ''' 得到数据总个数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataCount() As String
        Return _TableTag.Rows.Count.ToString
    End Function
    ''' <summary>
    ''' 得到当前页号
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPageIndex() As String
        Return _PageIndex.ToString
    End Function
    Public Function GetRowsNum() As String
        Return _RowsNum.ToString
    End Function

    ''' <summary>
    ''' 得到表的所有字段拼装起来
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetColumns()
        ' Loads the column definitions on first use and gives Nothing if GetTableCon reports
        ' failure.
        If _TableCon Is Nothing Then
            If GetTableCon(_CatId) = False Then
                Return Nothing
            End If
        End If
        Dim StrCol As String = String.Empty
        For I As Integer = 0 To _TableCon.Rows.Count - 1
            StrCol += _TableCon.Rows(I).Item("ColumnsCName") & ","
        Next
        ' Drops the trailing comma, so "Name,Size," becomes "Name,Size". At least one column row
        ' is required, since Remove on an empty string with index -1 throws.
        Return StrCol.Remove(StrCol.Length - 1)
    End Function

#End Region

#Region "以线程方式下载数据"
    ''' <summary>
    ''' 以线程方式下载数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetAllCatData()
        ' The minimum is lowered first because a maximum below the current minimum is refused.
        ' These limits apply to the whole process's thread pool.
        ThreadPool.SetMinThreads(0, 0)
        ThreadPool.SetMaxThreads(2, 2)
        Dim bLoaded As Boolean
        ' Starts one Download for each tag id that is not already in the cache, so calling it
        ' again only fetches what is missing.
        For Each dr As DataRow In _TableTag.Rows
            bLoaded = False
            If _AllDataDs.Tables.Count > 0 Then
                Dim res() As DataRow = _AllDataDs.Tables(0).Select("Id=" + dr("Id").ToString)
                If res.Length > 0 Then

                    bLoaded = True
                End If
            End If
            If bLoaded = False Then
                ' The object is registered before Go, so Clear and DownaData can cancel it.
                ' OnStart runs DownaData for the Id, and Move hands the object back to RemoveThr.
                Dim MyDown As New Download()
                SyncLock _ArryThread.SyncRoot
                    _ArryThread.Add(MyDown)
                End SyncLock
                MyDown.CatId = dr("Id")
                MyDown.OnStart = New Download.Down(AddressOf DownaData)
                MyDown.Move = New Download.Remove(AddressOf RemoveThr)
                MyDown.Go()
            End If

        Next
    End Sub
    Public Sub SetTableTag()
        ' A category of 0 lists the organisation categories from the server and database names set
        ' earlier. Any other value opens that catalog.
        If _CatId = 0 Then

            Dim Get_Or As New BraneRa.ClassTo_G.Cls_GetOrgCategory
            _TableTag = ADDNoid(Get_Or.GetOrgCategory(Conn_SvName, Conn_DbName, Nothing).DefaultView)

        Else
            Dim Get_T As DataTable = ZaltaTro.OpenCategory(_CatId, -888)
            _TableTag = ADDNoid(Get_T.DefaultView)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' 先从taTable得到数据如果不是马上从Service那里获取数据
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function reDate(ByVal Id As Integer) As String
        ' Tries the HTML cache first and returns the formatted row. Otherwise it queues work and
        ' returns "", so the caller must ask again later. Cached raw data only needs conversion,
        ' while a missing Id needs a download followed by conversion.
        If _TableHtml.Tables.Count > 0 Then
            Dim res() As DataRow = _TableHtml.Tables(0).Select("Id=" + Id.ToString)
            If res.Length > 0 Then
                Return GetDataFromHtmlTable(res)
            End If
        End If

        If _AllDataDs.Tables.Count > 0 Then
            Dim DsR() As DataRow = _AllDataDs.Tables(0).Select("Id=" + Id.ToString)
            If DsR.Length > 0 Then
                DsToHtml(Id)
                Return ""
            End If
        End If
        DownDataNow(Id)
        Return ""
    End Function

    ''' <summary>
    ''' 从Html表中得到数据
    ''' </summary>
    ''' <param name="Dr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataFromHtmlTable(ByRef Dr() As DataRow)
        ' Only the first row is read. _TableCon must be loaded, and its order sets the field order
        ' of the result.
        Dim StrData As String = String.Empty
        For Each dr1 As DataRow In _TableCon.Rows
            Dim Str1 As String = ""
            If Dr(0).Table.Columns.IndexOf(dr1("ColumnsName")) <> -1 Then
                Str1 = Dr(0).Item(dr1("ColumnsName")).ToString
            End If
            ' An empty or absent field becomes "&nbsp;", so every column still produces one field.
            Str1 = IIf(Str1 = "", "&nbsp;", Str1)
            StrData += Str1 + "#$%"

        Next
        ' Strips the final three-character separator. For columns valued "A" and empty, the result
        ' is "A#$%&nbsp;".
        Return StrData.Remove(StrData.Length - 3)
    End Function

    Public Sub DataToHtmlTable(ByVal Dr() As DataRow)
        Dim dtRow As New DataTable
        ' Clone copies the schema only, so AddCol adds its columns to this private copy and not to
        ' _AllDataDs. The first Merge creates _TableHtml's table with the extended schema.
        dtRow = _AllDataDs.Tables(0).Clone
        dtRow.Rows.Add(Dr(0).ItemArray)
        dtRow = AddCol(dtRow)
        _TableHtml.Merge(dtRow)
    End Sub
    Public Sub DataToHtmlTable(ByVal Id As Integer)
        ' The row is looked up in the raw cache. If it is not there, Dr(0) in the array overload
        ' throws.
        Dim DsR() As DataRow = _AllDataDs.Tables(0).Select("Id=" + Id.ToString)
        Me.DataToHtmlTable(DsR)
    End Sub
    Public Sub DsToHtml(ByVal Id As Integer)
        If DataToHtml Is Nothing Then
            DataToHtml = New DownloadNow
        End If
        ' The conversion runs later through the DataToHtml queue, which is why reDate returns ""
        ' at that point.
        Dim Dlink As New DownloadLink
        Dlink.CatId = Id
        Dlink.OnStart = New DownloadLink.Down(AddressOf DataToHtmlTable)
        DataToHtml.AddDownloadLink(Dlink)
    End Sub
    Public Function GetIds(ByVal PageIndex As Integer) As String
        If _TableTag Is Nothing Then
            SetTableTag()
        End If
        ' The lower clamp runs before the upper one. With no ids the page count is 0, so the index
        ' ends as -1; Get_From then gives 0 and Get_To gives -1, and no rows are selected.
        _PageIndex = PageIndex
        If _PageIndex < 0 Then
            _PageIndex = 0
        End If
        If _PageIndex > CDbl(GetPageCount()) - 1 Then
            _PageIndex = CDbl(GetPageCount()) - 1
        End If

        Dim From As Integer = Get_From(_PageIndex, _RowsNum)
        Dim To1 As Integer = Get_To(_PageIndex, _RowsNum, _TableTag.Rows.Count)


        ' Selects a page by position. With 20 per page, page 1 covers Noid 20 through 39. Noid
        ' values come from view positions, so a duplicate skipped in ADDNoid leaves a gap.
        Dim Ds() As DataRow = _TableTag.Select("Noid>=" + From.ToString + " and Noid<=" + To1.ToString)
        Dim StrIds As String = String.Empty
        For Each DRow As DataRow In Ds
            StrIds += DRow.Item("Id") & ","
        Next


        ' Every id is followed by a comma, the format ShowList expects.
        Return StrIds
    End Function

    Public Function GetAllow() As String

        Dim Al As New Page.SetAllow
        ' Passes the page count and current index, both as strings, to the paging helper.
        Return Al.SetAllowCustomPaging(GetPageCount, GetPageIndex)

    End Function
    Public Sub Sortable(ByVal Des As Boolean, ByVal ColNo As Integer)
        ' ColNo indexes the column definitions, and its SortName must name a column of the cached
        ' data.
        Dim Name As String = _TableCon.Rows(ColNo).Item("SortName")
        _AllDataDs.Tables(0).DefaultView.Sort = IIf(Des, Name + " Desc", Name + " ASC")
        _TableTag = Nothing
        ' Rebuilds the tag list from the sorted view, so Noid and paging follow the new order.
        ' Only ids already downloaded remain in the list.
        _TableTag = ADDNoid(_AllDataDs.Tables(0).DefaultView)
    End Sub
    Public Function CanSort() As Boolean
        ' True only when every listed id has been downloaded, so sorting would not shrink the
        ' list.
        If _TableTag.Rows.Count = _AllDataDs.Tables(0).Rows.Count Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function GetIco32(ByVal Id As Integer)
        ' Reads the converted row and returns "" until DataToHtmlTable has produced it. _TableHtml
        ' must already contain a table.
        Dim Dr() As DataRow = _TableHtml.Tables(0).Select("Id=" + Id.ToString)
        If Dr.Length > 0 Then
            Dim GetC As New GetCreat
            Return GetC.SufImgPath32(Dr(0)("Suffix").ToString, CShort(Dr(0)("Mode")), CShort(Dr(0)("Children")), CShort(Dr(0)("Kind")), Dr(0)("GDBH").ToString)
        End If
        Return ""
    End Function
    Public Function GetColValue(ByVal Id As Integer, ByVal Name As String)
        Dim Dr() As DataRow = _TableHtml.Tables(0).Select("Id=" + Id.ToString)
        If Dr.Length > 0 Then
            Return Dr(0).Item(Name)
        End If
        Return ""
    End Function
    Public Function GetPath(ByVal Id As Integer)
        ' Returns the cached path if present. Otherwise it fetches the path from the service once
        ' and stores it.
        Dim Dr() As DataRow = _PathTable.Select("Id=" + Id.ToString)
        If Dr.Length > 0 Then
            Return Dr(0).Item("path").ToString
        End If
        Dim Path As String
        Dim Ser As New ZaltaTro
        Path = Ser.GetPath(Id)
        _PathTable.Rows.Add(Id, Path)
        Return Path
    End Function

    Public Function GetFileExt(ByVal Id As Integer)
        ' Same cache-through pattern as GetPath, keyed by Id in _ExtTable.
        Dim Dr() As DataRow = _ExtTable.Select("Id=" + Id.ToString)
        If Dr.Length > 0 Then
            Return Dr(0).Item("Ext").ToString
        End If
        Dim Ext As String
        Dim Ser As New Page
        Ext = Ser.Ext_LinkString(Id)
        _ExtTable.Rows.Add(Id, Ext)
        Return Ext
    End Function
    Public Sub ShowList(ByVal ListIds As String)
        Clear()
        Dim dtTag As New DataTable
        dtTag.Columns.Add(New DataColumn("id", Type.GetType("System.Int32")))
        dtTag.Columns.Add(New DataColumn("Noid", Type.GetType("System.Int32")))
        ' Expects the comma-terminated format from GetIds. "7,9," splits into "7", "9" and "", and
        ' the loop stops before the empty element, adding rows (7,0) and (9,1).
        Dim PageIds() As String = ListIds.Split(",")
        For I As Integer = 0 To PageIds.Length - 2
            dtTag.Rows.Add(PageIds(I), I)

        Next
        PBar.Maximum = dtTag.Rows.Count
        _TableTag = dtTag
        GetAllCatData()
    End Sub
    Public Sub ReturnList()
        ' Reloads the current catalog from scratch and starts downloading it.
        Clear()
        SetTableTag()
        GetAllCatData()
    End Sub
    Public Function ReturnUp() As Integer
        Clear()
        ' Returns -1 at the top level, otherwise the parent id, with a null parent reported as 0.
        ' Current downloads are cleared in every case.
        If _CatId = 0 Then Return -1
        Dim Id As Object = GetPId(_CatId)
        If IsDBNull(Id) = False Then
            Return CInt(Id)
        Else
            Return 0
        End If
    End Function
    Public Sub ReSet()
        Clear()
        ' Unlike Clear, this also empties the HTML cache, so rows are converted again with current
        ' data.
        _TableHtml.Clear()
        SetTableTag()
        GetAllCatData()
    End Sub
    ''' <summary>
    ''' 显示查询控件
    ''' </summary>
    ''' <remarks></remarks>

    Public Function ShowSearch() As Boolean
        Dim X As New AllSearch
        X.CatID = _CatId
        ' Current work is cleared only when the dialog returns OK. The search result then becomes
        ' the tag list and its ids are downloaded.
        If X.ShowDialog(Me) = DialogResult.OK Then
            Clear()
            _TableTag = ADDNoid(X.DataTag.DefaultView)
            GetAllCatData()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 显示列控件
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ShowSetCol() As Boolean
        Dim Col As New SetCol
        Col.CatID = _CatId
        ' Any result other than Cancel counts as a change. _TableCon is not reloaded here.
        If Col.ShowDialog(Me) <> DialogResult.Cancel Then
            Return True
        End If
        Return False
    End Function


    Public Function GetPId(ByVal Id As Integer)

        Dim dtCat As DataTable = ZaltaTro.GetCatalog(Id)
        ' Reads PID from the first catalog row, which may be DBNull, as ReturnUp handles.
        Return dtCat.Rows(0).Item("PID")

    End Function
    Public Function ADDNoid(ByVal Dv As DataView) As DataTable
        Dim dtTag As New DataTable
        dtTag.Columns.Add(New DataColumn("id", Type.GetType("System.Int32")))
        dtTag.Columns.Add(New DataColumn("Noid", Type.GetType("System.Int32")))
        Dim res() As DataRow
        For I As Integer = 0 To Dv.Count - 1
            ' Keeps the first occurrence of each Id. Noid is the view position I, so the output
            ' keeps the view's order.
            res = dtTag.Select("Id=" & Dv(I).Item("Id"))
            If res.Length = 0 Then
                dtTag.Rows.Add(Dv(I).Item("Id"), I)
            End If

        Next
        ' Sizes the progress bar to the number of ids that will be downloaded.
        PBar.Maximum = dtTag.Rows.Count
        Return dtTag
    End Function
    ''' <summary>
    ''' 下载数据存取
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <remarks></remarks>
    Public Sub DownaData(ByVal Id As Integer)
        ' Uses double-checked loading. A cheap unlocked check comes first, then the slow service
        ' call runs outside the lock so workers do not serialise on it. Finally a re-check under
        ' the writer lock ensures only one copy of the Id is merged.
        Try
            If _AllDataDs.Tables.Count <> 0 Then
                Dim dr() As DataRow = _AllDataDs.Tables(0).Select("Id=" + Id.ToString)
                If dr.Length > 0 Then
                    Exit Sub
                End If
            End If

            Dim dtCat As DataTable = ZaltaTro.GetCatalog(Id)

            ' A timeout of -1 waits indefinitely for the writer lock.
            _Lock.AcquireWriterLock(-1)
            If _AllDataDs.Tables.Count <> 0 Then
                Dim dr() As DataRow = _AllDataDs.Tables(0).Select("Id=" + Id.ToString)
                If dr.Length > 0 Then
                    _Lock.ReleaseWriterLock()

                    Exit Sub
                End If
            End If
            _AllDataDs.Merge(dtCat)

            ' Progress is updated while the merged row count is stable under the lock.
            SetText()
            _Lock.ReleaseWriterLock()
            If _ArryThread IsNot Nothing Then
                Dim Thrs() As Object
                SyncLock _ArryThread.SyncRoot
                    Thrs = _ArryThread.ToArray()
                End SyncLock
                ' Cancels any Download object for this Id once its data is cached.
                For Each thr As Download In Thrs
                    If thr.CatId = Id Then
                        thr.Cancel()
                    End If
                Next
            End If


        Catch ex As Exception
        Finally
            ' Releases the lock if an exception, which is swallowed above, occurred between
            ' acquiring and releasing it.
            If _Lock.IsWriterLockHeld Then
                _Lock.ReleaseWriterLock()
            End If
        End Try


    End Sub
    ''' <summary>
    '''  即时下载和添加到TableHtml里
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <remarks></remarks>
    Public Sub DownaDataNow(ByVal Id As Integer)
        DownaData(Id)
        ' DownaData swallows its errors, so a failed download is seen here only as a missing row,
        ' and the method then does nothing.
        If _AllDataDs.Tables.Count = 0 Then
            Exit Sub
        End If
        Dim Ds() As DataRow = _AllDataDs.Tables(0).Select("Id=" + Id.ToString)
        If Ds.Length = 0 Then

            Exit Sub
        End If
        Me.DataToHtmlTable(Ds)

    End Sub
    Public Delegate Sub SetTextCallback()
    Private Sub SetText()


        ' Calls from worker threads are re-run on the UI thread through Invoke, which re-enters
        ' SetText on that thread.
        If Me.PBar.InvokeRequired Then
            Try
                Dim CallBack As New SetTextCallback(AddressOf SetText)

                Me.Invoke(CallBack)
            Catch ex As Exception
            End Try


        Else
            Try
                ' Value is set before Maximum. A Value outside the current range makes the
                ' ProgressBar throw, and the Catch discards that.
                Me.PBar.Value = _AllDataDs.Tables(0).Rows.Count
                Me.PBar.Maximum = _TableTag.Rows.Count
                If _AllDataDs.Tables.Count > 0 Then
                    ' Shows loaded/total, for example "12/45".
                    Me.MessNo.Text = _AllDataDs.Tables(0).Rows.Count & "/" & _TableTag.Rows.Count
                End If
            Catch ex As Exception
            End Try

        End If
    End Sub
    ''' <summary>
    ''' 添加两列，分别存放html格式标题和日期
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddCol(ByVal Dt As DataTable) As DataTable
        ' Suffix, Mode, Children, Kind, Subject and GDBH are read without null checks. Only Rela,
        ' state and FileDate fall back to defaults when DBNull.
        Dt.Columns.Add(New DataColumn("HtmlSubject", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("HtmlDate", Type.GetType("System.String")))

        Dim Date1 As Date
        Dim Children As Int16
        Dim GDBH As String
        Dim Id As Integer
        Dim Mode, Kind As Int16
        Dim Suffix, Subject As String
        For I As Integer = 0 To Dt.Rows.Count - 1
            Id = Dt.Rows(I)("ID")

            Suffix = Dt.Rows(I)("Suffix")
            Mode = Convert.ToInt16(Dt.Rows(I)("Mode"))
            Children = Convert.ToInt16(Dt.Rows(I)("Children"))
            Kind = Convert.ToInt16(Dt.Rows(I)("Kind"))
            Subject = Dt.Rows(I)("Subject")
            GDBH = Dt.Rows(I)("GDBH").ToString
            Dim bState As Int16 = 0
            Dim bPreid As String = String.Empty
            Dim bRela As String = String.Empty
            If Not Convert.IsDBNull(Dt.Rows(I)("Rela")) Then
                bRela = Dt.Rows(I)("Rela")
            End If
            If Convert.IsDBNull(Dt.Rows(I)("state")) = False Then
                bState = Convert.ToInt16(Dt.Rows(I)("state"))
            End If

            If Not Convert.IsDBNull(Dt.Rows(I)("FileDate")) Then
                Date1 = Dt.Rows(I)("FileDate")

            Else
                ' A missing FileDate is replaced by a fixed date, so HtmlDate and the IsNew check
                ' always have a value.
                Date1 = Convert.ToDateTime("2000-1-1")
            End If

            ' HtmlSubject joins four Page helper outputs in order: the input element, the icon,
            ' the subject link and the new marker. bPreid stays empty for every row.
            Dt.Rows(I)("HtmlSubject") = Page.linkInput(Id, Suffix, bPreid) & Page.GetImg(Suffix, Mode, Children, Kind, GDBH) & _
             Page.GetLinkSubject(Suffix, Subject, Id, bPreid, bState, bRela) & Page.IsNew(Date1)
            ' The short date format follows the current culture.
            Dt.Rows(I)("HtmlDate") = Date1.ToShortDateString
        Next
        Return Dt
    End Function
    Public Sub DownDataNow(ByVal Id As Integer)
        If MyDownload Is Nothing Then
            ' Recreated here because Clear sets it to Nothing.
            MyDownload = New DownloadNow
        End If

        Dim Dw As New DownloadLink
        Dw.CatId = Id

        ' The queued work downloads the Id and then converts it into _TableHtml.
        Dw.OnStart = New DownloadLink.Down(AddressOf DownaDataNow)
        MyDownload.AddDownloadLink(Dw)
    End Sub

    Private Function Get_From(ByVal PageIndex As Integer, ByVal PageSize As Integer) As Integer
        ' Example: page 2 with 20 per page starts at 40, and a negative product is raised to 0.
        Dim From As Integer = PageIndex * PageSize
        Return IIf(From < 0, 0, From)
    End Function
    Private Function Get_To(ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal DataCount As Integer) As Integer
        ' Last index of the page, capped at DataCount. For page 2 of 45 ids, (2 + 1) * 20 - 1 = 59
        ' becomes 45.
        Dim ToNo As Integer = (PageIndex + 1) * PageSize - 1
        If ToNo > DataCount Then ToNo = DataCount
        Return ToNo



    End Function
#Region "得到目录表列信息"
    ''' <summary>
    ''' Looks in three places in order: a per-catalog XML file in the Templates folder, then the
    ''' shared Catalog_all.xml, then the embedded Columns.xml. For the last two, the table index is
    ''' the catalog's Kind value, or 0 when Id is 0. Each branch returns True, and read errors
    ''' propagate as exceptions.
    ''' </summary>
    Public Function GetTableCon(ByVal Id As Integer) As Boolean
        Dim SavePath As String = Environment.GetFolderPath(Environment.SpecialFolder.Templates) + IO.Path.DirectorySeparatorChar

        '获取列的数据
        Dim Ds As New DataSet
        Dim I As Integer = 0
        If System.IO.File.Exists(SavePath + "Catalog_" + Id.ToString + ".xml") Then
            Ds.ReadXml(SavePath + "Catalog_" + Id.ToString + ".xml")
            _TableCon = Ds.Tables(0)
            Return True
        ElseIf System.IO.File.Exists(SavePath + "Catalog_all.xml") Then
            Ds.ReadXml(SavePath + "Catalog_all.xml")
            If Id <> 0 Then I = ZaltaTro.GetCatalogCol(Id, "Kind")
            _TableCon = Ds.Tables(I)
            Return True
        Else
            Dim t As Type

            ' 初始化Type对象,以便用它获取GetType方法和ManifestResourceStream方法
            t = GetType(GetData)
            Ds.ReadXml(t.Assembly.GetManifestResourceStream("FileListData.Columns.xml"))
            If Id <> 0 Then I = ZaltaTro.GetCatalogCol(Id, "Kind")

            _TableCon = Ds.Tables(I)
            Return True
        End If
    End Function
#End Region
#Region "清除资源"
    ''' <summary>
    ''' Called through each Download's Move delegate, usually from a worker thread.
    ''' </summary>
    Public Sub RemoveThr(ByVal Thr As Download)

        SyncLock _ArryThread.SyncRoot
            _ArryThread.Remove(Thr)
        End SyncLock
    End Sub
    Public Sub Clear()

        Try


            If _ArryThread IsNot Nothing Then
                ' The list is copied under the lock and Cancel is called outside it, so RemoveThr
                ' callbacks triggered by cancelling do not wait on this lock.
                Dim Thrs() As Object
                SyncLock _ArryThread.SyncRoot
                    Thrs = _ArryThread.ToArray()
                End SyncLock
                For Each thr As Download In Thrs

                    If thr IsNot Nothing Then
                        thr.Cancel()
                    End If
                Next
            End If
            SyncLock _ArryThread.SyncRoot
                _ArryThread.Clear()
            End SyncLock
            MyDownload = Nothing
            ' Before any download, Tables(0) does not exist. This call then throws, the Catch
            ' swallows it, and _TableTag is left unchanged.
            _AllDataDs.Tables(0).Rows.Clear()
            _TableTag = Nothing
        Catch ex As Exception
        End Try
    End Sub

#End Region


#Region "IObjectSafety 成员"

    Private Sub GetInterfaceSafetyOptions(ByVal riid As Integer, ByRef pdwSupportedOptions As Integer, ByRef pdwEnabledOptions As Integer) Implements BraneRa.AToMod.IObjectSafety.GetInterfaceSafetyOptions
        ' Fixed option values are reported for every interface, and riid is ignored.
        pdwSupportedOptions = 1
        pdwEnabledOptions = 2

    End Sub

    ''' <summary>
    ''' Requested options are accepted and discarded.
    ''' </summary>
    Private Sub SetInterfaceSafetyOptions(ByVal riid As Integer, ByVal dwOptionsSetMask As Integer, ByVal dwEnabledOptions As Integer) Implements BraneRa.AToMod.IObjectSafety.SetInterfaceSafetyOptions

    End Sub

#End Region
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Applies a fixed set of connection settings through the public setters, in the order a
        ' host would call them.
        SetSerDB("sl_data02")
        SetSerSV("demo_server")
        SetUserPsw("YOUR_PASSWORD")
        SetUsrId(10001)
        SetSerConnect("http://www.demo-host.example/demoservice/SerZaltatro.asmx")
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Shows whether the column dialog closed with anything other than Cancel.
        MessageBox.Show(ShowSetCol().ToString)
    End Sub
End Class
