Namespace ASClass
''' <summary>
''' Splits a catalog listing, a search result or any DataTable into one page and returns it in a
''' Struct.PageDate.
''' </summary>
Public Class GetPageData
    Dim _svName As String
    Dim _dbName As String
    ''' <summary>
    ''' Uses the default server and database from DbConn.
    ''' </summary>
    Public Sub New()
        _svName = DbConn.SvName
        _dbName = DbConn.DbName
    End Sub
    Public Sub New(ByVal sv As String, ByVal db As String)
        _svName = sv
        _dbName = db
    End Sub
    ''' <summary>
    ''' 高级搜索后显示分页数据
    ''' </summary>
    ''' <param name="SearchV">搜索22值</param>
    ''' <param name="PageSize">分页大小</param>
    ''' <param name="PageIndex">显示第几页</param>
    ''' <remarks></remarks>
    Public Function Get_PageData(ByVal SearchV As Struct.SearchValue, ByVal PageSize As Integer, ByVal PageIndex As Integer) As Struct.PageDate
        Dim Search As New Search(_svName, _dbName)
        Dim Dt_XML As DataTable
        ' "SuperSearch" searches without a category. Any other type limits the search to
        ' SearchV.CID.
        If SearchV.SearchType = "SuperSearch" Then
            Dt_XML = Search.SuperSearch(SearchV.SearKey, SearchV.OnlyArchive, SearchV.OnlyNOArchive, SearchV.OtherField, SearchV.CateGory, SearchV.Entry, SearchV.FullText, SearchV.T1, SearchV.T2, "")
        Else
            Dt_XML = Search.SuperSearch(SearchV.CID, SearchV.SearKey, SearchV.OnlyArchive, SearchV.OnlyNOArchive, SearchV.OtherField, SearchV.CateGory, SearchV.Entry, SearchV.FullText, SearchV.T1, SearchV.T2, "")
        End If
        Return Get_PageData(Dt_XML, PageSize, PageIndex)
    End Function
    ''' <summary>
    ''' 输出分页数据
    ''' </summary>
    ''' <param name="CID">栏目CID</param>
    ''' <param name="PageSize">分页大小</param>
    ''' <param name="PageIndex">显示第几页</param>
    ''' <remarks></remarks>
    Public Function Get_PageData(ByVal CID As Long, ByVal PageSize As Integer, ByVal PageIndex As Integer) As Struct.PageDate
        Dim Cat As New GetCatalog(_svName, _dbName)
        Dim Dt_XML As DataTable
        ' Lists the entries of the category, which are then paged like any other table.
        Dt_XML = Cat.OpenCategory(CID, "")
        Return Get_PageData(Dt_XML, PageSize, PageIndex)
    End Function
    ''' <summary>
    ''' 输出分页数据
    ''' </summary>
    ''' <param name="Dt">需要进行分页的DataTable</param>
    ''' <param name="PageSize">分页大小</param>
    ''' <param name="PageIndex">显示第几页</param>
    ''' <remarks></remarks>
    Public Function Get_PageData(ByVal Dt As DataTable, ByVal PageSize As Integer, ByVal PageIndex As Integer) As Struct.PageDate
        ' Format adds a Noid column to the caller's table in place.
        Dt = Format(Dt)
        Dim DCount As Integer = Dt.Rows.Count
        Dim P_From, P_To As Long
        ' PageSize must be non-zero, or integer division throws. For example, 25 rows with
        ' PageSize 10 gives 2, and the remainder makes it 3 pages.
        Dim PCount As Integer = DCount \ PageSize
        Dim PIndex As Integer = PageIndex

        If DCount Mod PageSize > 0 Then PCount += 1
        ' The index is clamped to the last page. With 0 rows PCount is 0, so PIndex ends at -1 and
        ' no rows are selected.
        If PIndex < 0 Then PIndex = 0
        If PIndex > PCount - 1 Then PIndex = PCount - 1
        ' For example, page 2 of size 10 gives From 20 and To 29, capped to 25 for 25 rows, so
        ' Noid 20 to 24 are selected.
        P_From = Get_From(PIndex, PageSize)
        P_To = Get_To(PIndex, PageSize, DCount)
        Dim DateStru As New Struct.PageDate With {.DataCount = DCount, .PageCount = PCount, _
                                                  .Date_Table = Get_PageData(Dt, P_From, P_To).DefaultView, .PageIndex = PIndex}
        Return DateStru
    End Function
    Private Function Get_PageData(ByVal Dt_XML As DataTable, ByVal FromNO As Long, ByVal ToNO As Long) As DataTable
        ' Rows are chosen by their position number, not by their place in the table.
        Dim DRows() As DataRow = Dt_XML.Select("Noid>=" & FromNO & " and Noid<=" & ToNO)
        Dim DSet As New DataSet
        If DRows.Length > 0 Then
            Dim I As Integer = 0
            While I < DRows.Length
                Dim Dt As New DataTable
                Dim Cat As New GetCatalog(_svName, _dbName)
                ' The full catalog record is fetched again for each selected ID, and DataSet.Merge
                ' combines these records into one table.
                Dt = Cat.GetCatalogOne(DRows(I)("ID"))
                DSet.Merge(Dt)
                System.Math.Min(System.Threading.Interlocked.Increment(I), I - 1)
            End While
        End If
        If DSet.Tables.Count > 0 Then
            Return DSet.Tables(0)
        Else
            ' An empty table without columns is returned when no row was selected.
            Dim Dt As New DataTable
            Return Dt
        End If
    End Function
    ''' <summary>
    ''' 将DataTable数据输出分页后的DataTable(不带目录数据)
    ''' </summary>
    ''' <param name="Dt">DataTable</param>
    ''' <param name="PageSize">分页大小</param>
    ''' <param name="PageIndex">输出第几页</param>
    ''' <remarks></remarks>
    Public Function Get_PageData_NoCatalog(ByVal Dt As DataTable, ByVal PageSize As Integer, ByVal PageIndex As Integer) As Struct.PageDate
        ' Same paging as Get_PageData, but the selected rows are copied as they stand, with no
        ' further catalog lookup.
        Dt = Format(Dt)
        Dim DCount As Integer = Dt.Rows.Count
        Dim P_From, P_To As Long
        Dim PCount As Integer = DCount \ PageSize
        Dim PIndex As Integer = PageIndex

        If DCount Mod PageSize > 0 Then PCount += 1
        If PIndex < 0 Then PIndex = 0
        If PIndex > PCount - 1 Then PIndex = PCount - 1
        P_From = Get_From(PIndex, PageSize)
        P_To = Get_To(PIndex, PageSize, DCount)
        Dim DateStru As New Struct.PageDate With {.DataCount = DCount, .PageCount = PCount, _
                                                  .Date_Table = Get_PageData_NoCatalog(Dt, P_From, P_To).DefaultView, .PageIndex = PIndex}
        Return DateStru
    End Function
    Private Function Get_PageData_NoCatalog(ByVal Dt_XML As DataTable, ByVal FromNO As Long, ByVal ToNO As Long) As DataTable
        Dim DRows() As DataRow = Dt_XML.Select("Noid>=" & FromNO & " and Noid<=" & ToNO)
        ' Clone copies only the schema, including Noid, so rows with the same columns can be
        ' added.
        Dim Dt As DataTable = Dt_XML.Clone
        If DRows.Length > 0 Then
            Dim I As Integer = 0
            While I < DRows.Length
                Dt.Rows.Add(DRows(I).ItemArray)
                I += 1
            End While
        End If
        Return Dt
    End Function
    ''' <summary>
    ''' 获取分页的起点 因为DataTable第一行从0开始的
    ''' </summary>
    ''' <param name="PageIndex">第几页</param>
    ''' <param name="PageSize">分页大小</param>
    ''' <remarks></remarks>
    Private Function Get_From(ByVal PageIndex As Integer, ByVal PageSize As Integer) As Long
        ' Zero-based, e.g. page 3 of size 10 starts at row 30.
        Return PageIndex * PageSize
    End Function
    ''' <summary>
    ''' 获取分页的终点
    ''' </summary>
    ''' <param name="PageIndex">第几页</param>
    ''' <param name="PageSize">分页大小</param>
    ''' <param name="DataCount">数据总条数</param>
    ''' <remarks></remarks>
    Private Function Get_To(ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal DataCount As Integer) As Long
        ' The last row of the page, capped at DataCount; extra Noid values simply match no row.
        Dim I As Long = (PageIndex + 1) * PageSize - 1
        If I > DataCount Then
            I = DataCount
        End If
        Return I
    End Function
    ''' <summary>
    ''' 添加一个序号列
    ''' </summary>
    ''' <param name="Dt">需要添加的DataTalbe</param>
    ''' <remarks></remarks>
    Private Function Format(ByVal Dt As DataTable) As DataTable
        ' Columns.Add throws if the table already has a Noid column, so a table can be formatted
        ' only once.
        Dt.Columns.Add(New DataColumn("Noid", GetType(System.Int32)))
        Dim I As Integer = 0
        While I < Dt.Rows.Count
            ' Noid numbers rows 0 to n-1 in their current order.
            Dt.Rows(I)("Noid") = I
            System.Math.Min(System.Threading.Interlocked.Increment(I), I - 1)
        End While
        Return Dt
    End Function
End Class
End Namespace
