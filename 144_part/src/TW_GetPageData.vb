''' <summary>
''' Turns a complete result table into one page of catalog rows. Both public entry points, by search
''' value or by catalog id, fetch a full DataTable and pass it to the DataTable overload. That
''' overload numbers the rows in a new Noid column, counts the pages, clamps the page index and
''' computes an inclusive Noid range. The private overload then joins the IDs of the rows in that
''' range into a comma list and fetches the rows to display through a separate database lookup, so
''' the returned table comes from that lookup and is not a slice of the input.
''' </summary>
Public Class TW_GetPageData




    Public Function Get_PageData(ByVal SearchValue As GARRAVEX.Catalog.SearchValue, ByVal PageSize As Integer, ByVal PageIndex As Integer) As ASClass.Struct.PageDate
        '返回的值
        'DataTable
        Dim Dt_XML As DataTable
        '第一步：执行搜索，得到一个完整的DataTable(Dt_XML)
        '生成检索对象
        Dim SearchSuper As GARRAVEX.Catalog.Search_Super = New GARRAVEX.Catalog.Search_Super

        '调用Search方法，得到完整的DataTable
        With SearchValue
            Dt_XML = SearchSuper.SuperSearch(.CID, .SearKey, .OnlyArchive, .OnlyNOArchive, .OtherField, _
                                         .CateGory, .Entry, .FullText, .T1, .T2, "", -888)
        End With

        '将DataSet和分页信息传给Get_PageData，得到PageDate,返回
        Return Get_PageData(Dt_XML, PageSize, PageIndex)


    End Function

    ''' <summary>
    ''' 返回符合条件的DataTable及分页信息
    ''' </summary>
    ''' <param name="CID">目录CID(Long类型)</param>
    ''' <param name="PageSize">一页的大小</param>
    ''' <param name="PageIndex">页码(从零开始算)</param>
    ''' <returns>返回PageData结构，包含了用于显示的DataTable,还有其他页信息</returns>
    ''' <remarks></remarks>
    Public Function Get_PageData(ByVal CID As Long, ByVal PageSize As Integer, ByVal PageIndex As Integer) As ASClass.Struct.PageDate
        '返回的值
        'DataTable
        Dim Dt_XML As DataTable
        '第一步：执行搜索，得到一个完整的DataTable(Dt_XML)
        '生成目录对象
        Dim CatalogBase As GARRAVEX.Catalog.CatalogBase = New GARRAVEX.Catalog.CatalogBase

        '调用OpenCategory方法，得到完整的DataTable
        Dt_XML = CatalogBase.OpenCategory(CID, -888, "")
        '将DataSet和分页信息传给Get_PageData，得到PageDate,返回
        Return Get_PageData(Dt_XML, PageSize, PageIndex)
    End Function

    ''' <summary>
    ''' 返回符合条件的Datable及分页信息
    ''' </summary>
    ''' <param name="Dt">DataTable形式的目录</param>
    ''' <param name="PageSize">一页的大小</param>
    ''' <param name="PageIndex">页码(从零开始算)</param>
    ''' <returns>返回PageData结构，包含用于显示的DataTable,还有其他页信息</returns>
    ''' <remarks></remarks>
    Public Function Get_PageData(ByVal Dt As DataTable, ByVal PageSize As Integer, ByVal PageIndex As Integer) As ASClass.Struct.PageDate

        ' 添加序号列 Noid
        Dt = Format(Dt)
        Dim DataCount As Integer = Dt.Rows.Count
        Dim PageCount As Integer
        Dim From_PageDate As Long
        Dim To_PageDate As Long

        ' For example, 23 rows with a PageSize of 10 give 23 \ 10 = 2 with a remainder of 3, so
        ' PageCount is 3. A PageSize of 0 makes the integer division throw.
        PageCount = DataCount \ PageSize
        If (DataCount Mod PageSize) > 0 Then
            PageCount += 1
        End If

        ' Indexes past the end become the last page first, then negative indexes become 0.
        If PageIndex > PageCount - 1 Then
            PageIndex = PageCount - 1
        End If
        ' With no rows PageCount is 0, so the first clamp sets PageIndex to -1 and this one brings
        ' it back to 0.
        If PageIndex < 0 Then
            PageIndex = 0
        End If

        '得到起始值
        From_PageDate = Get_From(PageIndex, PageSize)
        '得到终止值（含）
        To_PageDate = Get_To(PageIndex, PageSize, DataCount)

        '生成PageDate
        Dim PageDate As New ASClass.Struct.PageDate
        With PageDate
            .DataCount = DataCount
            .PageCount = PageCount
            ' Continuing the example, a PageIndex of 5 becomes 2, From is 20, and To is 29 capped
            ' to 23. Only Noid 20 to 22 exist, so three rows are selected.
            .Date_Table = Get_PageData(Dt, From_PageDate, To_PageDate)
            .PageIndex = PageIndex
        End With

        Return PageDate

    End Function

    ''' <summary>
    ''' 返回符合条件的datatable
    ''' </summary>
    ''' <param name="Dt_XML"></param>
    ''' <param name="FromNO"></param>
    ''' <param name="ToNO"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Get_PageData(ByVal Dt_XML As DataTable, ByVal FromNO As Long, ByVal ToNO As Long) As DataTable
        '得到要显示的文档的CID
        Dim Result As DataRow() = Dt_XML.Select("Noid>=" & FromNO & " and Noid<=" & ToNO)

        ' Commas go only between entries, so IDs 4, 9 and 12 give "4,9,12". When no row matches,
        ' the list stays empty and the empty string is still passed to the lookup.
        Dim CIDS As String = String.Empty

        If Result.Length > 0 Then
            For i As Integer = 0 To Result.Length - 1
                CIDS += Result(i).Item("ID").ToString
                If i <> Result.Length - 1 Then
                    CIDS += ","
                End If
            Next
        End If

        '到这里得到要显示的文档的CIDs字符串，下面得到相对应的DataTable
        Dim Cls_GetCatalogFromCID1 As New ZaltaTro.ClTo_G.Cls_GetCatalogFromCID

        Dim In_Dba_Conn As GARRAVEX.UserConn.UserConn = New GARRAVEX.UserConn.UserConn
        Dim Dba_Conn As SqlClient.SqlConnection = In_Dba_Conn.GetSqlDBconn()
        Cls_GetCatalogFromCID1.CIDs = CIDS
        ' The lookup runs under the user id and password held by UserConn.
        Cls_GetCatalogFromCID1.OperationUid = In_Dba_Conn.UserUID
        Cls_GetCatalogFromCID1.Password = In_Dba_Conn.UserPsw

        Dim ReturnValue As DataTable = Cls_GetCatalogFromCID1.GetCatalogFromCID(Dba_Conn)
        Dba_Conn.Close()

        Return ReturnValue

    End Function

    '得到一个起始值
    Private Function Get_From(ByVal PageIndex As Integer, ByVal PageSize As Integer) As Long
        Return PageIndex * PageSize
    End Function

    '得到一个终止值(含)
    Private Function Get_To(ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal DataCount As Integer) As Long
        Dim ToNO As Long
        ToNO = (PageIndex + 1) * PageSize - 1
        ' Noid runs from 0 to DataCount - 1, so capping at DataCount selects the same rows as
        ' capping at the last index.
        If ToNO > DataCount Then
            ToNO = DataCount
        End If
        Return ToNO
    End Function

    '文档格式化，添加序号列 Noid
    Private Function Format(ByVal Dt As DataTable) As DataTable
        Dim I As Integer = 0


        ' 添加一列 Noid表示序号
        Dim ColumnXh As DataColumn = New DataColumn("Noid", Type.GetType("System.Int32"))
        ' The column is added to the caller's own table, so that table gains Noid, and a table
        ' that already has a Noid column makes Add throw. Numbering starts at 0 in row order,
        ' which the range filter relies on.
        Dt.Columns.Add(ColumnXh)
        While I < Dt.Rows.Count
            Dt.Rows(I).Item("Noid") = I
            I += 1
        End While

        Format = Dt
    End Function

End Class
