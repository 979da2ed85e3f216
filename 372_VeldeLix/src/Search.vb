' Turns search options into a ClassTo_A.Cls_AllFind request and runs it against the server and
' database named in Value. The two shorter overloads only fill in a date range and an XML value of
' -888 before calling the full overload. The full overload maps the Boolean options to numeric
' flags, sets the key, and returns the resulting DataTable.
Imports BraneRa
''' <summary>
''' 在线搜索URL地址中，加入sv=server7&db=miremex 就可以了。关键所在：通过控件获取linkss.ini文件，
''' </summary>
''' <remarks></remarks>
Public Class Search
    ''' <summary>
    ''' 全文搜索，
    ''' </summary>
    ''' <param name="SearKey"></param>
    ''' <param name="OnlyArchive"></param>
    ''' <param name="OnlyNOArchive"></param>
    ''' <param name="OtherField"></param>
    ''' <param name="CateGory"></param>
    ''' <param name="Entry"></param>
    ''' <param name="FullText"></param>
    ''' <param name="Year">最近几年，－2，表示，最近2年的数据，动态时间</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SuperSearch(ByVal SearKey As String, ByVal OnlyArchive As Boolean, ByVal OnlyNOArchive As Boolean, ByVal OtherField As Boolean, ByVal CateGory As Boolean, ByVal Entry As Boolean, ByVal FullText As Boolean, ByVal Year As Integer, ByVal Order As String) As DataTable
        Dim d1, d2 As String
        ' Example: Year 2 sets T1 730 days before today. Both dates are short date strings in the
        ' current culture.
        d1 = DateTime.Now.AddDays(-365 * Year).ToShortDateString
        d2 = DateTime.Now.ToShortDateString
        Return SuperSearch(SearKey, OnlyArchive, OnlyNOArchive, OtherField, CateGory, Entry, FullText, d1, d2, Order, -888)
    End Function
    Public Function SuperSearch(ByVal SearKey As String, ByVal OnlyArchive As Boolean, ByVal OnlyNOArchive As Boolean, ByVal OtherField As Boolean, ByVal CateGory As Boolean, ByVal Entry As Boolean, ByVal FullText As Boolean, ByVal T1 As String, ByVal T2 As String, ByVal Order As String) As DataTable
        Return SuperSearch(SearKey, OnlyArchive, OnlyNOArchive, OtherField, CateGory, Entry, FullText, T1, T2, Order, -888)

    End Function
    Public Function SuperSearch(ByVal SearKey As String, ByVal OnlyArchive As Boolean, ByVal OnlyNOArchive As Boolean, ByVal OtherField As Boolean, ByVal CateGory As Boolean, ByVal Entry As Boolean, ByVal FullText As Boolean, ByVal T1 As String, ByVal T2 As String, ByVal Order As String, ByVal XML As Int16) As DataTable
        Dim ClsSearch As ClassTo_A.Cls_AllFind
        Dim TrueField, TrueCategory, TrueEntry, TrueFullText As Short
        TrueField = 0 : TrueCategory = 0 : TrueEntry = 0 : TrueFullText = 0
        If OtherField Then TrueField = 1
        If CateGory Then TrueCategory = 1
        If Entry Then TrueEntry = 1
        If FullText Then TrueFullText = 1
        ' Each flag is 0 or 1, except Category and Entry, which become 5 under OnlyArchive and 6
        ' under OnlyNOArchive. With both options set, 6 wins because it is applied second.
        If OnlyArchive Then
            If CateGory Then
                TrueCategory = 5
            End If
            If Entry Then
                TrueEntry = 5
            End If
        End If
        If OnlyNOArchive Then
            If CateGory Then
                TrueCategory = 6
            End If
            If Entry Then
                TrueEntry = 6
            End If
        End If
        ClsSearch = New ClassTo_A.Cls_AllFind
        ' Entry is stored in the Catalog property. OtherField and FullText ignore the two archive
        ' options.
        ClsSearch.Catalog = TrueEntry
        ClsSearch.Category = TrueCategory
        ClsSearch.FullText = TrueFullText
        ' Keys of two or more characters that start with "(" and contain lowercase "like" get
        ' "%%###" in front, e.g. "(a like 'x')" becomes "%%###(a like 'x')". Every other key is
        ' passed unchanged, whichever branch runs.
        If SearKey.Length > 1 Then
            If SearKey.Substring(0, 1) = "(" AndAlso SearKey.LastIndexOf("like") <> -1 Then
                ClsSearch.KeyX = "%%###" & SearKey
            ElseIf SearKey.Substring(0, 1) = "%" Then
                ClsSearch.KeyX = SearKey
            Else
                ClsSearch.KeyX = SearKey
            End If

        Else
            ClsSearch.KeyX = SearKey
        End If
        ClsSearch.OtherField = TrueField
        ClsSearch.T1 = T1
        ClsSearch.T2 = T2
        ClsSearch.XML = XML

        ClsSearch.StrOrder = Order

        Return ClsSearch.AllFind(Value.Conn_SvName, Value.Conn_DbName, Nothing)
    End Function
End Class
