Imports System.Data
Imports System.Data.SqlClient
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_A
Imports ZaltaTro.ClTo_G
Imports ZaltaTro
Namespace ASClass
    Public Class Search
        ''' <summary>
        ''' Server and database names handed to DbConn.GetConn on every call. The default
        ''' constructor reads them once from DbConn, so a later change to DbConn.SvName or
        ''' DbConn.DbName does not reach an existing instance.
        ''' </summary>
        Private _svName, _dbName As String
        Sub New()
            _svName = DbConn.SvName
            _dbName = DbConn.DbName
        End Sub

        Sub New(ByVal sv As String, ByVal db As String)
            _svName = sv
            _dbName = db
        End Sub
        ''' <summary>
        ''' Turns a year count into a date window that ends today. T1 is today minus 365 × Year days
        ''' and T2 is today, both as short date strings in the current culture. For example, Year =
        ''' 2 starts 730 days back, and Year = 0 gives T1 = T2 = today. CID 0 goes to the full
        ''' overload.
        ''' </summary>
        Public Function SuperSearch(ByVal SearKey As String, ByVal OnlyArchive As Boolean, ByVal OnlyNOArchive As Boolean, ByVal OtherField As Boolean, ByVal CateGory As Boolean, ByVal Entry As Boolean, ByVal FullText As Boolean, ByVal Year As Integer, ByVal Order As String) As DataTable
            Dim t1 As String = Now.AddDays(-365 * Year).ToShortDateString
            Dim t2 As String = Now.ToShortDateString
            Return SuperSearch(0, SearKey, OnlyArchive, OnlyNOArchive, OtherField, CateGory, Entry, FullText, t1, t2, Order)
        End Function
        Public Function SuperSearch(ByVal SearKey As String, ByVal OnlyArchive As Boolean, ByVal OnlyNOArchive As Boolean, ByVal OtherField As Boolean, ByVal CateGory As Boolean, ByVal Entry As Boolean, ByVal FullText As Boolean, ByVal T1 As String, ByVal T2 As String, ByVal Order As String) As DataTable
            Return SuperSearch(0, SearKey, OnlyArchive, OnlyNOArchive, OtherField, CateGory, Entry, FullText, T1, T2, Order)
        End Function

        Public Function SuperSearch(ByVal CID As Long, ByVal SearKey As String, ByVal OnlyArchive As Boolean, ByVal OnlyNOArchive As Boolean, ByVal OtherField As Boolean, ByVal CateGory As Boolean, ByVal Entry As Boolean, ByVal FullText As Boolean, ByVal Year As Integer, ByVal Order As String) As DataTable
            Dim t1 As String = Now.AddDays(-365 * Year).ToShortDateString
            Dim t2 As String = Now.ToShortDateString
            Return SuperSearch(CID, SearKey, OnlyArchive, OnlyNOArchive, OtherField, CateGory, Entry, FullText, t1, t2, Order)
        End Function

        ''' <summary>
        ''' Packs the booleans into the numeric codes that Cls_AllFind takes. It then fills in the
        ''' key, the date range, the order and the credentials of the current DbConn user, and runs
        ''' AllFind on a new connection.
        ''' </summary>
        Public Function SuperSearch(ByVal CID As Long, ByVal SearKey As String, ByVal OnlyArchive As Boolean, ByVal OnlyNOArchive As Boolean, ByVal OtherField As Boolean, ByVal CateGory As Boolean, ByVal Entry As Boolean, ByVal FullText As Boolean, ByVal T1 As String, ByVal T2 As String, ByVal Order As String) As DataTable
            Dim Other As Short = 0
            Dim Cate As Short = 0
            Dim ent As Short = 0
            Dim Full As Short = 0
            If OtherField = True Then Other = 1
            If CateGory = True Then Cate = 1
            If Entry = True Then ent = 1
            If FullText = True Then Full = 1
            ' Archive flags change only the category and entry codes: 1 becomes 5 for OnlyArchive
            ' or 6 for OnlyNOArchive. The OnlyNOArchive block runs last, so when both flags are
            ' true the code is 6. A false CateGory or Entry stays 0.
            If OnlyArchive Then
                If CateGory = True Then Cate = 5
                If Entry = True Then ent = 5
            End If
            If OnlyNOArchive Then
                If CateGory = True Then Cate = 6
                If Entry = True Then ent = 6
            End If
            Dim al As New Cls_AllFind
            al.CID = CID
            al.Catalog = ent
            al.CateGory = Cate
            al.FullText = Full
            ' A key is changed only if it is longer than one character, starts with '(' and
            ' contains the lowercase text 'like'; it then gets the prefix '%%###'. For example,
            ' '(a like 1)' becomes '%%###(a like 1)'. Every other key, including one that starts
            ' with '%', passes through unchanged.
            If SearKey.Length > 1 Then
                If SearKey.Substring(0, 1) = "(" And SearKey.LastIndexOf("like") <> -1 Then
                    al.KeyX = "%%###" & SearKey
                ElseIf SearKey.Substring(0, 1) = "%" Then
                    al.KeyX = SearKey
                Else
                    al.KeyX = SearKey
                End If
            Else
                al.KeyX = SearKey
            End If
            al.OtherField = Other
            al.T1 = T1
            al.T2 = T2
            al.OperationUid = DbConn.UserID
            al.Password = DbConn.UserPsw
            al.XML = -888
            al.StrOrder = Order
            Dim Mytb As DataTable = Nothing
            Dim MyConn As New SqlClient.SqlConnection
            MyConn = DbConn.GetConn(_svName, _dbName)
            ' If AllFind throws, the connection is still closed and the exception goes on to the
            ' caller.
            Try
                Mytb = al.AllFind(MyConn)
            Finally
                MyConn.Close()
            End Try
            MyConn = Nothing
            Return Mytb
        End Function

        ''' <summary>
        ''' Asks the server for the current user's search permission level and returns that level's
        ''' name. 255 is both the starting value and the result that stands for no level. In that
        ''' case the method returns a fixed message that says the user has no super-search right.
        ''' </summary>
        Public Function Get_FinMj() As String
            Dim MjId As Integer = 255
            Dim Error_Str As String = ""
            Dim _Get_FinMj As New ClTo_G.Cls_GetFindMj
            Dim _Get_MjName As New ClTo_G.Cls_GetMjName
            Dim MyConn As New SqlClient.SqlConnection
            _Get_FinMj.OperationUid = DbConn.UserID
            _Get_FinMj.Password = DbConn.UserPsw
            MyConn = DbConn.GetConn(_svName, _dbName)
            Try
                MjId = _Get_FinMj.GetFindMj(MyConn)
                ' Both lookups share one open connection, which is closed once after both.
                If MjId <> 255 Then
                    _Get_MjName.MjID = MjId
                    Error_Str = _Get_MjName.GetMjName(MyConn)
                Else
                    Error_Str = "你没有超级检索权"
                End If
            Finally
                MyConn.Close()
            End Try
            MyConn = Nothing
            Return Error_Str
        End Function
    End Class
End Namespace
