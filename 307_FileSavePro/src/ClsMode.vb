' Wraps a SQL Server database behind one module: ANSI ini-file helpers, table loaders built on
' SqlDataAdapter, blob upload helpers, and a family of classes that each run one stored procedure.
' In each wrapper, cmmStar builds the command, the subclass then appends its own parameters in a
' fixed order, and cmmEnd turns a chosen range of empty strings into NULL before it either fills a
' DataTable or runs ExecuteNonQuery. ClsAcNew and ClsAcNec put operator id, password and CID
' parameters first and shift that NULL range by their count, so every parameter position depends
' on these offsets. Operator id, password and the failure flag are Shared, so every wrapper
' instance in the process reads and changes the same values. The rest is a connection builder, a
' tree node that carries node kind and ids, a list-view sorter, and a helper that turns one data
' row into per-field updates and an RTF blob.
Imports System.Data.SqlClient
Module ClsMode

    ''' <summary>
    ''' Binds the ANSI entry point, so strings are marshalled through the system code page; the
    ''' return value is the number of characters copied into lpReturnedString, not counting the
    ''' terminating null.
    ''' </summary>
    Public Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Despite the trailing w, this binds WritePrivateProfileStringA, the ANSI variant. Besides
    ''' WriteIni, the error loggers below call it directly, with the current time as the section
    ''' name.
    ''' </summary>
    Public Declare Ansi Function WritePrivateProfileStringw Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' The ByRef parameters are never reassigned, so callers' variables come back unchanged; a
    ''' missing section or key file is created by the API.
    ''' </summary>
    Sub WriteIni(ByVal sINIFile As String, ByRef sSection As String, ByRef skey As String, ByRef sValue As String)
        Dim st As String
        ' A value holds one line in an ini file, so CR and LF each become a space; "a" & vbCrLf &
        ' "b" is stored as "a  b" with two spaces.
        st = sValue.Replace(vbCr, " ").Replace(vbLf, " ")
        WritePrivateProfileStringw(sSection, skey, st, sINIFile)
    End Sub

    ''' <summary>
    ''' Returns the stored value or sDefault when the key is absent; values longer than 254
    ''' characters come back cut to 254, because the API keeps room for its null in the
    ''' 255-character buffer.
    ''' </summary>
    Function sGetINI(ByVal sINIFile As String, ByVal sSection As String, ByVal skey As String, ByVal sDefault As String) As String '获取ini文件的数值

        Dim rStr As String, i As Integer
        ' Pre-sizes the buffer the API writes into; a String passed ByVal to a Declare is
        ' marshalled as a writable ANSI buffer and copied back.
        rStr = New String(" "c, 255)
        i = GetPrivateProfileString(sSection, skey, sDefault, rStr, 255, sINIFile)
        ' Keeps only the characters the API reported; for a stored value "abc" the call returns 3,
        ' so the padding spaces after the null are dropped.
        sGetINI = rStr.Substring(0, i)

    End Function

 
    ''' <summary>
    ''' Loads a whole table into a new DataTable with a 300-second query timeout; for "filetemp" it
    ''' loads only rows with id 0, which gives the column layout without pulling stored blobs.
    ''' </summary>
    Public Function ConnectToTable(ByVal TableName As String, ByVal cn_Quatatix As SqlClient.SqlConnection) As DataTable
        Dim rssql As String
        ' The name match is exact and case-sensitive, so "FileTemp" falls to the select-everything
        ' branch.
        If TableName = "filetemp" Then
            rssql = "select * from filetemp where id=0"
        Else
            rssql = "select * from " & TableName
        End If

        Dim caTa As New SqlClient.SqlDataAdapter(rssql, cn_Quatatix)
        ' A command builder bound to the adapter lets Update generate INSERT, UPDATE and DELETE
        ' statements from the select, using the columns it returns.
        Dim cbdaTa As New SqlClient.SqlCommandBuilder(caTa)
        caTa.SelectCommand.CommandTimeout = 300
        ConnectToTable = New DataTable()
        caTa.Fill(ConnectToTable)
    End Function
    ''' <summary>
    ''' Same query as the DataTable overload, with the parameter order swapped so the two overloads
    ''' differ by signature; it returns the adapter unfilled so the caller can fill a table, add
    ''' rows and write them back through the attached command builder.
    ''' </summary>
    Public Function ConnectToTable(ByVal cn_Quatatix As SqlClient.SqlConnection, ByVal TableName As String) As SqlClient.SqlDataAdapter
        Dim rssql As String
        If TableName = "filetemp" Then
            rssql = "select * from filetemp where id=0"
        Else
            rssql = "select * from " & TableName
        End If

        Dim caTa As New SqlClient.SqlDataAdapter(rssql, cn_Quatatix)
        Dim cbdaTa As New SqlClient.SqlCommandBuilder(caTa)
        caTa.SelectCommand.CommandTimeout = 300
        ConnectToTable = caTa
    End Function

    ''' <summary>
    ''' Uploads a stream's bytes as one new filetemp row, then runs WriteFile to move that row into
    ''' fileTable for record iID. Returns the random batch number tying the two steps together, or 0
    ''' when any step failed, which callers can test because a real batch is never below 1.
    ''' </summary>
    Public Function rsToBin(ByVal iFile As IO.Stream, ByVal iID As Long, ByVal iUid As Integer, ByVal Suffix As String, ByVal fileTable As String, ByVal cn_Quatatix As SqlClient.SqlConnection, Optional ByVal Temp As String = "", Optional ByVal Sequence As Short = 0) As Integer
        Dim cFile As New Cls_WriteFile, Buf() As Byte, caTa As SqlClient.SqlDataAdapter
        Dim Rs As DataTable = New DataTable()
        Dim Rw As DataRow
        Try

            ' Seeds Rnd from the system timer so batch numbers differ between runs.
            Randomize()
            ' Fetching through the id=0 query gives a table with filetemp's columns, so NewRow
            ' below has every column the insert needs.
            caTa = ConnectToTable(cn_Quatatix, "filetemp")
            caTa.Fill(Rs)
            Rw = Rs.NewRow()
            Rw("id") = iID
            Rw("uid") = iUid
            Rw("size") = iFile.Length
            ' An empty suffix is stored as "." so the Suffix column is never an empty string.
            Rw("Suffix") = IIf(Suffix = "", ".", Suffix)
            ' Rnd is in [0,1), so the result is 1 to 9999; for Rnd = 0.5, 9999 * 0.5 + 1 = 5000.5,
            ' truncated to 5000. It must fit Cls_WriteFile.Batch, a Short.
            Rw("Batch") = CInt(Int(9999 * Rnd() + 1))
            Rw("Temp") = Temp
            ' An empty stream leaves content unset, so the inserted row gets the column's default;
            ' ReDim with -1 would otherwise create a zero-length array.
            If iFile.Length > 0 Then
                ReDim Buf(iFile.Length - 1)
                ' Rewinds first because the caller may have left the position at the end after
                ' writing the stream; the whole length is then read in a single Read call.
                iFile.Position = 0
                iFile.Read(Buf, 0, iFile.Length)
                Rw("content") = Buf
            End If
            Rs.Rows.Add(Rw)
            ' Sends the new row as an INSERT through the command builder's generated command;
            ' nothing reaches fileTable until WriteFile runs.
            caTa.Update(Rs)
            ' Sequence, CID, TableName and Batch are what the WriteFile procedure uses to pick the
            ' filetemp row and its target; the batch is read back from the row so both steps use
            ' the same value.
            cFile.Sequence = Sequence
            cFile.CID = iID
            cFile.TableName = fileTable
            cFile.Batch = CInt(Rw("Batch"))
            cFile.WriteFile(cn_Quatatix)
            ' The stream is closed only on success; after a failure it stays open and the caller
            ' still owns it.
            iFile.Close()
        Catch
            ' Any error from fill, insert or WriteFile is shown to the user here instead of being
            ' rethrown.
            MsgBox(Err.Description)
            Return 0
        End Try
        ' Reached only on success, because the Catch returns first.
        Return Rw("Batch")

    End Function
    ''' <summary>
    ''' Byte-array variant of the upload above with no error handling, so any failure reaches the
    ''' caller; it sets no Sequence, so Cls_WriteFile keeps 0 and WriteFile receives the table name
    ''' alone.
    ''' </summary>
    Public Sub rsToBin(ByRef Buf() As Byte, ByVal iID As Integer, ByVal iUid As Short, ByVal Suffix As String, ByVal fileTable As String, ByVal cn_Quatatix As SqlClient.SqlConnection, Optional ByVal Temp As String = "")
        Dim cFile As New Cls_WriteFile, caTa As SqlClient.SqlDataAdapter
        Dim Rs As DataTable = New DataTable()
        Dim Rw As DataRow

        Randomize()
        caTa = ConnectToTable(cn_Quatatix, "filetemp")
        caTa.Fill(Rs)
        Rw = Rs.NewRow()
        Rw("id") = iID
        Rw("uid") = iUid
        ' Size is the array length; an empty array stores 0 and, as below, no content value.
        Rw("size") = Buf.Length

        Rw("Suffix") = IIf(Suffix = "", ".", Suffix)
        Rw("Batch") = CInt(Int(9999 * Rnd() + 1))
        Rw("Temp") = Temp
        If Buf.Length > 0 Then
            Rw("content") = Buf
        End If
        Rs.Rows.Add(Rw)
        caTa.Update(Rs)
        ' Unlike the stream variant, no batch number is returned, so the caller cannot tell which
        ' filetemp row was used.
        cFile.CID = iID
        cFile.TableName = fileTable
        cFile.Batch = CInt(Rw("Batch"))
        cFile.WriteFile(cn_Quatatix)

    End Sub
    ''' <summary>
    ''' Base of every stored-procedure wrapper: it owns the command that cmmStar creates and cmmEnd
    ''' executes, so on one instance cmmStar must run before parameters are added and before cmmEnd.
    ''' </summary>
    Public Class ClsAcNex
        ''' <summary>
        ''' Rebuilt by each cmmStar call, so one wrapper instance runs one call at a time and the
        ''' command of the previous call is dropped.
        ''' </summary>
        Protected cmmdata As SqlCommand
        ''' <summary>
        ''' Shared across all wrappers and used both as CommandTimeout in seconds and as a flag: 500
        ''' means normal, 300 means a closed connection was detected, after which every later
        ''' DataTable call skips the query.
        ''' </summary>
        Protected Shared tDelay As Short = 500

        ''' <summary>
        ''' Logs the failed procedure's name and error text to ErrLog.ini in the startup folder,
        ''' then disposes the adapter, command and table it was given. The Nothing assignments clear
        ''' only these ByVal copies, so the cmmdata field and the caller's table variable still
        ''' point to the disposed objects until cmmStar runs again.
        ''' </summary>
        Private Sub ToNothing(ByVal cmmdata As SqlCommand, ByVal objDA As SqlDataAdapter, ByVal daTable As DataTable)
            ' The section name is the current date and time as text, so each failure gets its own
            ' section and a second failure in the same second overwrites the first entry.
            WritePrivateProfileStringw(Now, "存储过程" & cmmdata.CommandText & "错误", Err.Description, Application.StartupPath + "\ErrLog.ini")
            If Not objDA Is Nothing Then objDA.Dispose() : objDA = Nothing
            If Not cmmdata Is Nothing Then cmmdata.Dispose() : cmmdata = Nothing
            If Not daTable Is Nothing Then daTable.Dispose() : daTable = Nothing
        End Sub
        ''' <summary>
        ''' Creates the stored-procedure command named SName on cnndata using the shared timeout;
        ''' derived classes call this first and then add their parameters, whose order the cmmEnd
        ''' ranges rely on.
        ''' </summary>
        Protected Sub cmmStar(ByRef cnndata As SqlConnection, ByRef SName As String)
            cmmdata = New SqlCommand(SName, cnndata)
            cmmdata.CommandTimeout = tDelay
            cmmdata.CommandType = CommandType.StoredProcedure
        End Sub
        ''' <summary>
        ''' Replaces empty-string values with DBNull for parameters S through E, counted by position
        ''' in the order they were added. With the defaults S=1 and E=0 the loop does not run. A
        ''' Nothing value also compares equal to "" and becomes DBNull.
        ''' </summary>
        Private Sub cmmMod(ByVal S As Byte, ByVal E As Byte)
            Dim i As Byte
            For i = S To E
                ' The Object-to-string comparison converts "" to a number when the value is
                ' numeric, which throws, so callers keep the range on string parameters only.
                If cmmdata.Parameters(i).Value = "" Then
                    cmmdata.Parameters(i).Value = DBNull.Value
                End If
            Next i
        End Sub

        ''' <summary>
        ''' Fills dbVal from the procedure's result; callers pass their own function name, so the
        ''' table becomes the function's return value. After a failure dbVal keeps what it held,
        ''' usually Nothing, and once the shared flag is 300 it becomes a one-column table named
        ''' "No" with no rows.
        ''' </summary>
        Protected Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            Dim objDA As SqlDataAdapter
            Dim ds As New DataSet()
            Try
                cmmMod(S, E)
                objDA = New SqlDataAdapter(cmmdata)
                ' Once the flag is 300 the query is skipped for every wrapper in the process, and
                ' no Fill is attempted again.
                If tDelay = 500 Then
                    objDA.Fill(ds)
                    ' Takes the last result set, so a procedure that returns a status set before
                    ' its data returns the data. With no result set the index is -1, which throws
                    ' into the Catch.
                    dbVal = ds.Tables(ds.Tables.Count - 1)
                End If
            Catch
                ' Only a closed connection switches the shared flag; other errors are logged and
                ' the next call tries again.
                If cmmdata.Connection.State = ConnectionState.Closed Then
                    MessageBox.Show("SQL数据库连接已关闭,请打开连接再重新登陆系统！")
                    ' Also lowers the timeout that cmmStar gives later commands to 300 seconds,
                    ' because it reads the same field.
                    tDelay = 300
                End If
                ' Logs and disposes; dbVal goes in ByVal, so the caller's reference is not cleared
                ' by ToNothing.
                ToNothing(cmmdata, objDA, dbVal)
            End Try
            ' Gives callers a non-Nothing table with one column while the connection is marked
            ' closed, so code reading Columns or Rows does not fail on Nothing.
            If tDelay = 300 Then
                dbVal = New DataTable()
                dbVal.Columns.Add("No")
            End If
        End Sub
        ''' <summary>
        ''' Runs the procedure without reading rows. dbVal receives the affected-row count, which is
        ''' -1 when the procedure sets NOCOUNT ON. On failure dbVal keeps its old value, normally 0,
        ''' and the callers below read their output parameters only when it is nonzero.
        ''' </summary>
        Protected Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            Try
                cmmMod(S, E)
                ' ExecuteNonQuery needs an already open connection, unlike Fill, which opens a
                ' closed one itself.
                dbVal = cmmdata.ExecuteNonQuery()
            Catch
                ToNothing(cmmdata, Nothing, Nothing)
            End Try
        End Sub

    End Class
    ''' <summary>
    ''' Adds the shared operator id and password as the first two parameters of every call and
    ''' shifts cmmEnd ranges by two to step over them.
    ''' </summary>
    Public Class ClsAcNew
        Inherits ClsAcNex
        ''' <summary>
        ''' Shared, so setting OperationUid or Password on any instance, for example after login,
        ''' changes what every later wrapper call sends.
        ''' </summary>
        Protected Shared m_iOperationUId As Integer
        Protected Shared m_sPassword As String
        Public Property OperationUid() As Integer
            Get
                Return m_iOperationUId
            End Get
            Set(ByVal Value As Integer)
                m_iOperationUId = Value
            End Set
        End Property
        Public Property Password() As String
            Get
                Return m_sPassword
            End Get
            Set(ByVal Value As String)
                m_sPassword = Value
            End Set
        End Property
        Protected Sub cmmStar(ByRef cnndata As SqlConnection, ByRef SName As String)
            MyBase.cmmStar(cnndata, SName)
            cmmdata.Parameters.Add("@OperationUid", SqlDbType.Int).Value = m_iOperationUId
            cmmdata.Parameters.Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
        End Sub

        ''' <summary>
        ''' Adds 2 to both ends of the range so callers count from their own first parameter; the
        ''' defaults 1 and 0 become 3 and 2 and still convert nothing.
        ''' </summary>
        Overloads Protected Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 2, E + 2)
        End Sub
        Overloads Protected Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 2, E + 2)
        End Sub
    End Class
    Public Class ClsAcNec
        Inherits ClsAcNew
        Protected m_iCID As Integer
        Public Property CID() As Integer
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Protected Sub cmmStar(ByRef cnndata As SqlConnection, ByRef SName As String)
            MyBase.cmmStar(cnndata, SName)
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = m_iCID
        End Sub

        ''' <summary>
        ''' Shifted by 1 here and by 2 more in ClsAcNew; for example 8 and 15 reach ClsAcNex as 11
        ''' and 18.
        ''' </summary>
        Overloads Protected Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 1, E + 1)
        End Sub
        Overloads Protected Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 1, E + 1)
        End Sub
    End Class
    ''' <summary>
    ''' Sends every category attribute to the addcategory procedure and returns its last result set.
    ''' </summary>
    Public Class Cls_AddCategory
        Inherits ClsAcNew
        Private m_sOperation As String, m_iIstpls As Short, m_sCategorysuffix As String, m_iIsrecycle As Short, m_iToID As Integer, m_iMode As Short
        Private m_sQZH As String, m_sArchiveNo As String, m_iMjID As Short, m_sCategoryName As String, m_sAuthor As String, m_sGeogID As String
        Private m_sCategoryTag As String, m_iTier As Short, m_iTier_Sequence As Short, m_sTplsname As String, m_sOtherFieldTplsName As String
        Private m_sFileTplsName As String, m_sCategoryTplsName As String, m_sRptTplsName As String, m_sRecycleBinName As String, m_sDescription As String, m_iBGQX As Short
        Private m_iKind As Short, m_sRela As String, m_iState As Short
        Public Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
            End Set
        End Property
        Public Property RptTplsName() As String
            Get
                Return m_sRptTplsName
            End Get
            Set(ByVal Value As String)
                m_sRptTplsName = Value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        Public Property BGQX() As Short
            Get
                Return m_iBGQX
            End Get
            Set(ByVal Value As Short)
                m_iBGQX = Value
            End Set
        End Property
        Public Property Kind() As Short
            Get
                Return m_iKind
            End Get
            Set(ByVal Value As Short)
                m_iKind = Value
            End Set
        End Property

        Public Property State() As Short
            Get
                Return m_iState
            End Get
            Set(ByVal Value As Short)
                m_iState = Value
            End Set
        End Property

        Public Property Istpls() As Short
            Get
                Return m_iIstpls
            End Get
            Set(ByVal Value As Short)
                m_iIstpls = Value
            End Set
        End Property
        Public Property IsRecycle() As Short
            Get
                Return m_iIsrecycle
            End Get
            Set(ByVal Value As Short)
                m_iIsrecycle = Value
            End Set
        End Property
        Public Property CategorySuffix() As String
            Get
                Return m_sCategorysuffix
            End Get
            Set(ByVal Value As String)
                m_sCategorysuffix = Value
            End Set
        End Property
        Public Property ToID() As Integer
            Get
                Return m_iToID
            End Get
            Set(ByVal Value As Integer)
                m_iToID = Value
            End Set
        End Property
        Public Property Mode() As Short
            Get
                Return m_iMode
            End Get
            Set(ByVal Value As Short)
                m_iMode = Value
            End Set
        End Property
        Public Property QZH() As String
            Get
                Return m_sQZH
            End Get
            Set(ByVal Value As String)
                m_sQZH = Value
            End Set
        End Property
        Public Property ArchiveNO() As String
            Get
                Return m_sArchiveNo
            End Get
            Set(ByVal Value As String)
                m_sArchiveNo = Value
            End Set
        End Property
        Public Property MjID() As Short
            Get
                Return m_iMjID
            End Get
            Set(ByVal Value As Short)
                m_iMjID = Value
            End Set
        End Property
        Public Property CategoryName() As String
            Get
                Return m_sCategoryName
            End Get
            Set(ByVal Value As String)
                m_sCategoryName = Value
            End Set
        End Property
        Public Property Author() As String
            Get
                Return m_sAuthor
            End Get
            Set(ByVal Value As String)
                m_sAuthor = Value
            End Set
        End Property
        Public Property GeogID() As String
            Get
                Return m_sGeogID
            End Get
            Set(ByVal Value As String)
                m_sGeogID = Value
            End Set
        End Property
        Public Property Tier() As Short
            Get
                Return m_iTier
            End Get
            Set(ByVal Value As Short)
                m_iTier = Value
            End Set
        End Property
        Public Property TplsName() As String
            Get
                Return m_sTplsname
            End Get
            Set(ByVal Value As String)
                m_sTplsname = Value
            End Set
        End Property
        Public Property OtherfieldTplsname() As String
            Get
                Return m_sOtherFieldTplsName
            End Get
            Set(ByVal Value As String)
                m_sOtherFieldTplsName = Value
            End Set
        End Property
        Public Property FileTplsname() As String
            Get
                Return m_sFileTplsName
            End Get
            Set(ByVal Value As String)
                m_sFileTplsName = Value
            End Set
        End Property
        Public Property CategoryTplsname() As String
            Get
                Return m_sCategoryTplsName
            End Get
            Set(ByVal Value As String)
                m_sCategoryTplsName = Value
            End Set
        End Property
        Public Property RecycleBinName() As String
            Get
                Return m_sRecycleBinName
            End Get
            Set(ByVal Value As String)
                m_sRecycleBinName = Value
            End Set
        End Property
        Public Property Tier_Sequence() As Short
            Get
                Return m_iTier_Sequence
            End Get
            Set(ByVal Value As Short)
                m_iTier_Sequence = Value
            End Set
        End Property
        Public Property CategoryTag() As String
            Get
                Return m_sCategoryTag
            End Get
            Set(ByVal Value As String)
                m_sCategoryTag = Value
            End Set
        End Property
        Public Property Rela() As String
            Get
                Return m_sRela
            End Get
            Set(ByVal Value As String)
                m_sRela = Value
            End Set
        End Property

        ''' <summary>
        ''' The Add calls must keep this order, because the range passed to cmmEnd counts positions:
        ''' Tplsname is the 18th parameter after the two base ones.
        ''' </summary>
        Public Function AddCategory(ByRef cnndata As SqlConnection) As DataTable

            cmmStar(cnndata, "addcategory")
            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@Istpls", SqlDbType.SmallInt).Value = m_iIstpls
                .Add("@Isrecycle", SqlDbType.SmallInt).Value = m_iIsrecycle
                .Add("@Categorysuffix", SqlDbType.VarChar).Value = m_sCategorysuffix
                .Add("@Mode", SqlDbType.SmallInt).Value = m_iMode
                .Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
                .Add("@ArchiveNo", SqlDbType.VarChar).Value = m_sArchiveNo
                .Add("@MjID", SqlDbType.SmallInt).Value = m_iMjID
                .Add("@CategoryName", SqlDbType.VarChar).Value = m_sCategoryName
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
                .Add("@CategoryTag", SqlDbType.VarChar).Value = m_sCategoryTag
                .Add("@Tier", SqlDbType.SmallInt).Value = m_iTier
                .Add("@Tier_Sequence", SqlDbType.SmallInt).Value = m_iTier_Sequence
                .Add("@BGQX", SqlDbType.SmallInt).Value = m_iBGQX
                .Add("@Kind", SqlDbType.SmallInt).Value = m_iKind
                .Add("@Rela", SqlDbType.VarChar).Value = m_sRela
                .Add("@State", SqlDbType.SmallInt).Value = m_iState
                ' A ToID of 0 compares equal to Nothing, so 0 is sent as NULL and any other id is
                ' sent as is.
                .Add("@ToID", SqlDbType.Int).Value = IIf(m_iToID = Nothing, DBNull.Value, m_iToID)
                .Add("@Tplsname", SqlDbType.VarChar).Value = m_sTplsname
                .Add("@OtherFieldTplsName", SqlDbType.VarChar).Value = m_sOtherFieldTplsName
                .Add("@FileTplsName", SqlDbType.VarChar).Value = m_sFileTplsName
                .Add("@CategoryTplsName", SqlDbType.VarChar).Value = m_sCategoryTplsName
                .Add("@RptTplsName", SqlDbType.VarChar).Value = m_sRptTplsName
                .Add("@RecycleBinName", SqlDbType.VarChar).Value = m_sRecycleBinName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
            End With
            ' 18 to 25 becomes positions 20 to 27, which are the eight string parameters from
            ' Tplsname to Author; any of them left empty is sent as NULL.
            cmmEnd(AddCategory, 18, 25)
        End Function
    End Class
    ''' <summary>
    ''' Reads category records through getorgcategory, passing a version tag appended to the shared
    ''' password and keeping an empty copy of the result's layout for failed calls.
    ''' </summary>
    Public Class Cls_GetOrgCategory
        Inherits ClsAcNew
        ''' <summary>
        ''' Shared across instances: the column layout of the first non-Nothing result, with no
        ''' rows.
        ''' </summary>
        Private Shared GaTable As DataTable
        Private m_iID As Integer, m_sVer As String
        ''' <summary>
        ''' The tag defaults to "NETCS"; setting Ver to "" sends the password unchanged.
        ''' </summary>
        Public Sub New()
            m_sVer = "NETCS"
        End Sub
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        Public Property Ver() As String
            Get
                Return m_sVer
            End Get
            Set(ByVal Value As String)
                m_sVer = Value
            End Set
        End Property
        Public Function GetOrgCategory(ByRef cnndata As SqlConnection) As DataTable
            ' Saves the shared password because the next lines change it for every wrapper until
            ' it is restored below.
            Dim M_Pwd As String = ClsAcNew.m_sPassword
            If m_sVer <> "" Then
                ' For password "p" the procedure receives "p,###NETCS" in @Pslwd.
                ClsAcNew.m_sPassword = M_Pwd & ",###" + m_sVer
            End If
            cmmStar(cnndata, "getorgcategory")
            ' ID 0 is sent as NULL, since an Integer 0 equals Nothing.
            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = IIf(m_iID = Nothing, DBNull.Value, m_iID)
            cmmEnd(GetOrgCategory)

            ' Clone copies only the columns and constraints, so the cache holds the layout and no
            ' data.
            If GaTable Is Nothing AndAlso GetOrgCategory IsNot Nothing Then GaTable = GetOrgCategory.Clone
            ' After a failure the caller gets the cached empty table instead of Nothing, but only
            ' if an earlier call succeeded.
            If GetOrgCategory Is Nothing Then GetOrgCategory = GaTable

            ' Runs after cmmEnd, which handles its own exceptions, so the shared password is put
            ' back after failed calls as well.
            ClsAcNew.m_sPassword = M_Pwd
        End Function
    End Class
    ''' <summary>
    ''' Reads one category with a sequence range; FromSeq and ToSeq are sent as given, including 0.
    ''' </summary>
    Public Class Cls_OpenCategory
        Inherits ClsAcNec
        Private m_iFromSeq As Short, m_iToSeq As Short
        Public Property FromSeq() As Short
            Get
                Return m_iFromSeq
            End Get
            Set(ByVal Value As Short)
                m_iFromSeq = Value
            End Set
        End Property
        Public Property ToSeq() As Short
            Get
                Return m_iToSeq
            End Get
            Set(ByVal Value As Short)
                m_iToSeq = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns the last result set of opencategory; no empty-string conversion is requested.
        ''' </summary>
        Public Function OpenCategory(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "opencategory")
            cmmdata.Parameters.Add("@FromSeq", SqlDbType.SmallInt).Value = m_iFromSeq
            cmmdata.Parameters.Add("@ToSeq", SqlDbType.SmallInt).Value = m_iToSeq
            cmmEnd(OpenCategory)
        End Function

    End Class
    ''' <summary>
    ''' Sends a new file's catalog attributes to the addfile procedure and returns its last result
    ''' set.
    ''' </summary>
    Public Class Cls_AddFile
        Inherits ClsAcNew
        Private m_sOperation As String, m_iToFolderID As Integer, m_sSubject As String, m_sSuffix As String, m_sTag As String, m_iSize As Integer
        Private m_dFileDate As String, m_sAuthor As String, m_iMjID As Short, m_iState As Short, m_sEmergency As String, m_iQuantity As Short, m_iMode As Short
        Private m_iPages As Short, m_sGeogID As String, m_sQZH As String, m_sArchiveNo As String, m_sZTC As String, m_sFLH As String, m_iBGQX As Short
        Private m_sDescription As String, m_iTier As Short, m_iTier_Sequence As Short, m_iKind As Short, m_sRela As String

        Public Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
            End Set
        End Property
        Public Property ToFolderID() As Integer
            Get
                Return m_iToFolderID
            End Get
            Set(ByVal Value As Integer)
                m_iToFolderID = Value
            End Set
        End Property
        Public Property Subject() As String
            Get
                Return m_sSubject
            End Get
            Set(ByVal Value As String)
                m_sSubject = Value
            End Set
        End Property
        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property
        Public Property Tag() As String
            Get
                Return m_sTag
            End Get
            Set(ByVal Value As String)
                m_sTag = Value
            End Set
        End Property
        Public Property Size() As Integer
            Get
                Return m_iSize
            End Get
            Set(ByVal Value As Integer)
                m_iSize = Value
            End Set
        End Property
        Public Property FileDate() As String
            Get
                Return m_dFileDate
            End Get
            Set(ByVal Value As String)
                m_dFileDate = Value
            End Set
        End Property
        Public Property Author() As String
            Get
                Return m_sAuthor
            End Get
            Set(ByVal Value As String)
                m_sAuthor = Value
            End Set
        End Property
        Public Property MjID() As Short
            Get
                Return m_iMjID
            End Get
            Set(ByVal Value As Short)
                m_iMjID = Value
            End Set
        End Property
        Public Property Emergency() As String
            Get
                Return m_sEmergency
            End Get
            Set(ByVal Value As String)
                m_sEmergency = Value
            End Set
        End Property
        Public Property Quantity() As Short
            Get
                Return m_iQuantity
            End Get
            Set(ByVal Value As Short)
                m_iQuantity = Value
            End Set
        End Property
        Public Property Pages() As Short
            Get
                Return m_iPages
            End Get
            Set(ByVal Value As Short)
                m_iPages = Value
            End Set
        End Property
        Public Property GeogID() As String
            Get
                Return m_sGeogID
            End Get
            Set(ByVal Value As String)
                m_sGeogID = Value
            End Set
        End Property
        Public Property Mode() As Short
            Get
                Return m_iMode
            End Get
            Set(ByVal Value As Short)
                m_iMode = Value
            End Set
        End Property
        Public Property QZH() As String
            Get
                Return m_sQZH
            End Get
            Set(ByVal Value As String)
                m_sQZH = Value
            End Set
        End Property
        Public Property ArchiveNO() As String
            Get
                Return m_sArchiveNo
            End Get
            Set(ByVal Value As String)
                m_sArchiveNo = Value
            End Set
        End Property
        Public Property ZTC() As String
            Get
                Return m_sZTC
            End Get
            Set(ByVal Value As String)
                m_sZTC = Value
            End Set
        End Property
        Public Property FLH() As String
            Get
                Return m_sFLH
            End Get
            Set(ByVal Value As String)
                m_sFLH = Value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property

        Public Property Rela() As String
            Get
                Return m_sRela
            End Get
            Set(ByVal Value As String)
                m_sRela = Value
            End Set
        End Property

        Public Property Tier() As Short
            Get
                Return m_iTier
            End Get
            Set(ByVal Value As Short)
                m_iTier = Value
            End Set
        End Property
        Public Property Tier_Sequence() As Integer
            Get
                Return m_iTier_Sequence
            End Get
            Set(ByVal Value As Integer)
                m_iTier_Sequence = Value
            End Set
        End Property
        Public Property BGQX() As Short
            Get
                Return m_iBGQX
            End Get
            Set(ByVal Value As Short)
                m_iBGQX = Value
            End Set
        End Property
        Public Property Kind() As Short
            Get
                Return m_iKind
            End Get
            Set(ByVal Value As Short)
                m_iKind = Value
            End Set
        End Property
        Public Property State() As Short
            Get
                Return m_iState
            End Get
            Set(ByVal Value As Short)
                m_iState = Value
            End Set
        End Property

        ''' <summary>
        ''' The parameter order fixes positions for cmmEnd: Tag is the 17th after the two base
        ''' parameters.
        ''' </summary>
        Public Function AddFile(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "addfile")
            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@ToFolderID", SqlDbType.Int).Value = m_iToFolderID
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Size", SqlDbType.Int).Value = m_iSize
                .Add("@FileDate", SqlDbType.VarChar).Value = m_dFileDate
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
                .Add("@MjID", SqlDbType.SmallInt).Value = m_iMjID
                .Add("@Quantity", SqlDbType.SmallInt).Value = m_iQuantity
                .Add("@Mode", SqlDbType.SmallInt).Value = m_iMode
                .Add("@Tier", SqlDbType.SmallInt).Value = m_iTier
                .Add("@Tier_Sequence", SqlDbType.Int).Value = m_iTier_Sequence
                .Add("@BGQX", SqlDbType.SmallInt).Value = m_iBGQX
                .Add("@Kind", SqlDbType.SmallInt).Value = m_iKind
                .Add("@Rela", SqlDbType.VarChar).Value = m_sRela
                .Add("@State", SqlDbType.SmallInt).Value = m_iState

                ' Pages of 0 is sent as NULL; the other numeric fields send 0 as 0.
                .Add("@Pages", SqlDbType.SmallInt).Value = IIf(m_iPages = Nothing, DBNull.Value, m_iPages)

                .Add("@Tag", SqlDbType.VarChar).Value = m_sTag
                .Add("@Emergency", SqlDbType.VarChar).Value = m_sEmergency
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
                .Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
                .Add("@ArchiveNo", SqlDbType.VarChar).Value = m_sArchiveNo
                .Add("@ZTC", SqlDbType.VarChar).Value = m_sZTC
                .Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' 17 to 24 becomes positions 19 to 26, the string parameters from Tag to Description;
            ' Pages, just before them, is left out because a numeric value cannot be compared with
            ' "".
            cmmEnd(AddFile, 17, 24)
        End Function

    End Class

    ''' <summary>
    ''' Grants rights for user Uid on item ID through AddUserRight and returns the affected-row
    ''' count.
    ''' </summary>
    Public Class Cls_AddUserRight
        Inherits ClsAcNew
        Private m_iUid As Integer, m_iID As Integer, m_iSlRole As Short, m_iSlMj As Short
        Public Property Uid() As Integer
            Get
                Return m_iUid
            End Get
            Set(ByVal Value As Integer)
                m_iUid = Value
            End Set
        End Property
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        Public Property Slrole() As Short
            Get
                Return m_iSlRole
            End Get
            Set(ByVal Value As Short)
                m_iSlRole = Value
            End Set
        End Property
        Public Property SlMj() As Short
            Get
                Return m_iSlMj
            End Get
            Set(ByVal Value As Short)
                m_iSlMj = Value
            End Set
        End Property
        Public Function AddUserRight(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "AddUserRight")
            With cmmdata.Parameters
                .Add("@Uid", SqlDbType.Int).Value = m_iUid
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@SlRole", SqlDbType.Int).Value = m_iSlRole
                ' SlMj is a Short but goes out as TinyInt, so it must be 0 to 255 for the
                ' parameter to accept it.
                .Add("@SlMj", SqlDbType.TinyInt).Value = m_iSlMj
            End With
            cmmEnd(AddUserRight)
        End Function
    End Class

    Public Class Cls_GetPath
        Inherits ClsAcNex
        Protected m_iCID As Integer
        Public Property CID() As Integer
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Public Function GetPath(ByRef cnndata As SqlConnection) As String
            Dim iRet As Integer
            cmmStar(cnndata, "getpath")
            With cmmdata.Parameters
                .Add("@CID", SqlDbType.Int).Value = m_iCID
                ' Output parameters of variable length need a size; 255 is the most the procedure
                ' can return here.
                .Add("@Path", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output
            End With
            cmmEnd(iRet)
            ' Integer in a condition: any nonzero count, including -1 under NOCOUNT ON, counts as
            ' success.
            If iRet Then
                GetPath = cmmdata.Parameters("@Path").Value
            End If
            ' Turns the Nothing left by a skipped read into "".
            If GetPath Is Nothing Then GetPath = ""
        End Function
    End Class
    Public Class Cls_IsSysAdmin
        Inherits ClsAcNew
        Public Function IsSysAdmin(ByRef cnndata As SqlConnection) As Integer
            Dim iRet As Integer
            cmmStar(cnndata, "issysadmin")
            With cmmdata.Parameters
                .Add("@IsSysA", SqlDbType.TinyInt).Direction = ParameterDirection.Output
            End With
            cmmEnd(iRet)
            If iRet Then
                IsSysAdmin = cmmdata.Parameters("@IsSysA").Value
            End If
        End Function
    End Class

    ''' <summary>
    ''' Inherits ClsAcNex directly, so the login check sends its own user name and password instead
    ''' of the shared operator values.
    ''' </summary>
    Public Class Cls_IsUserName
        Inherits ClsAcNex
        ''' <summary>
        ''' m_sPassword here is an instance field, separate from the Shared one in ClsAcNew; setting
        ''' it does not change what other wrappers send.
        ''' </summary>
        Private m_sUserName As String, m_sPassword As String
        Public Property UserName() As String
            Get
                Return m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property
        Public Property Password() As String
            Get
                Return m_sPassword
            End Get
            Set(ByVal Value As String)
                m_sPassword = Value
            End Set
        End Property

        Public Function IsUserName(ByRef cnndata As SqlConnection) As Integer
            Dim iRet As Integer
            cmmStar(cnndata, "isusername")
            With cmmdata.Parameters
                .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                .Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
                .Add("@UserID", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            cmmEnd(iRet)
            If iRet Then
                IsUserName = cmmdata.Parameters("@UserID").Value
            End If
        End Function
    End Class
    ''' <summary>
    ''' Updates catalog fields of record CID through updatecatalog and returns its last result set.
    ''' </summary>
    Public Class Cls_UpdateCatalog
        Inherits ClsAcNec
        Private m_sSubject As String, m_sTag As String, m_dFileDate As String, m_sAuthor As String, m_iMjID As Short
        Private m_sEmergency As String, m_iQuantity As Short, m_sZTC As String, m_sFLH As String
        Private m_iPages As Short, m_sDescription As String, m_sGeogID As String, m_sQZH As String
        Private m_iBGQX As Short, m_sRela As String, m_iState As Short

        Public Property Subject() As String
            Get
                Return m_sSubject
            End Get
            Set(ByVal Value As String)
                m_sSubject = Value
            End Set
        End Property
        Public Property Tag() As String
            Get
                Return m_sTag
            End Get
            Set(ByVal Value As String)
                m_sTag = Value
            End Set
        End Property
        Public Property FileDate() As String
            Get
                Return m_dFileDate
            End Get
            Set(ByVal Value As String)
                m_dFileDate = Value
            End Set
        End Property
        Public Property Author() As String
            Get
                Return m_sAuthor
            End Get
            Set(ByVal Value As String)
                m_sAuthor = Value
            End Set
        End Property
        Public Property MjID() As Short
            Get
                Return m_iMjID
            End Get
            Set(ByVal Value As Short)
                m_iMjID = Value
            End Set
        End Property
        Public Property Emergency() As String
            Get
                Return m_sEmergency
            End Get
            Set(ByVal Value As String)
                m_sEmergency = Value
            End Set
        End Property
        Public Property Quantity() As Short
            Get
                Return m_iQuantity
            End Get
            Set(ByVal Value As Short)
                m_iQuantity = Value
            End Set
        End Property
        Public Property Pages() As Short
            Get
                Return m_iPages
            End Get
            Set(ByVal Value As Short)
                m_iPages = Value
            End Set
        End Property
        Public Property GeogID() As String
            Get
                Return m_sGeogID
            End Get
            Set(ByVal Value As String)
                m_sGeogID = Value
            End Set
        End Property
        Public Property QZH() As String
            Get
                Return m_sQZH
            End Get
            Set(ByVal Value As String)
                m_sQZH = Value
            End Set
        End Property
        Public Property ZTC() As String
            Get
                Return m_sZTC
            End Get
            Set(ByVal Value As String)
                m_sZTC = Value
            End Set
        End Property
        Public Property FLH() As String
            Get
                Return m_sFLH
            End Get
            Set(ByVal Value As String)
                m_sFLH = Value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        Public Property BGQX() As Short
            Get
                Return m_iBGQX
            End Get
            Set(ByVal Value As Short)
                m_iBGQX = Value
            End Set
        End Property
        Public Property Rela() As String
            Get
                Return m_sRela
            End Get
            Set(ByVal Value As String)
                m_sRela = Value
            End Set
        End Property
        Public Property State() As Short
            Get
                Return m_iState
            End Get
            Set(ByVal Value As Short)
                m_iState = Value
            End Set
        End Property

        Public Function UpdateCatalog(ByRef cnndata As SqlConnection) As DataTable

            cmmStar(cnndata, "updatecatalog")
            With cmmdata.Parameters
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
                .Add("@MjID", SqlDbType.SmallInt).Value = m_iMjID
                .Add("@Emergency", SqlDbType.VarChar).Value = m_sEmergency
                .Add("@Quantity", SqlDbType.SmallInt).Value = m_iQuantity
                .Add("@BGQX", SqlDbType.SmallInt).Value = m_iBGQX
                .Add("@Rela", SqlDbType.VarChar).Value = m_sRela
                .Add("@State", SqlDbType.SmallInt).Value = m_iState
                ' A Pages value of 0 is sent as NULL.
                .Add("@Pages", SqlDbType.SmallInt).Value = IIf(m_iPages = Nothing, DBNull.Value, m_iPages)
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Tag", SqlDbType.VarChar).Value = m_sTag
                .Add("@FileDate", SqlDbType.VarChar).Value = m_dFileDate
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
                .Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
                .Add("@ZTC", SqlDbType.VarChar).Value = m_sZTC
                .Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' 8 to 15 becomes positions 11 to 18 after the three base parameters, covering Subject
            ' through Description; the numeric and Rela and State parameters before them are not
            ' converted.
            cmmEnd(UpdateCatalog, 8, 15)
        End Function
    End Class

    ''' <summary>
    ''' Sends a mode value and four extra strings; the strings travel inside the password parameter,
    ''' not as separate parameters.
    ''' </summary>
    Public Class Cls_UpdateMode
        Inherits ClsAcNec
        Private m_iMode As Short, m_sSuff_GD As String, m_sWs_JH As String, m_sLJFS_JH As String, m_sBHFS_JH As String
        Public Property Mode() As Short
            Get
                Return m_iMode
            End Get
            Set(ByVal Value As Short)
                m_iMode = Value
            End Set
        End Property
        Public Property Suff_GD() As String
            Get
                Return m_sSuff_GD
            End Get
            Set(ByVal Value As String)
                m_sSuff_GD = Value
            End Set
        End Property
        Public Property Ws_JH() As String
            Get
                Return m_sWs_JH
            End Get
            Set(ByVal Value As String)
                m_sWs_JH = Value
            End Set
        End Property
        Public Property LJFS_JH() As String
            Get
                Return m_sLJFS_JH
            End Get
            Set(ByVal Value As String)
                m_sLJFS_JH = Value
            End Set
        End Property
        Public Property BHFS_JH() As String
            Get
                Return m_sBHFS_JH
            End Get
            Set(ByVal Value As String)
                m_sBHFS_JH = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns the affected-row count of UpdateMode.
        ''' </summary>
        Public Function UpdateMode(ByRef cnndata As SqlConnection) As Integer
            Dim M_Pwd As String = ClsAcNew.m_sPassword
            ' For password "p" and strings "a","b","c","d" the procedure gets "p,###a,b,c,d"; a
            ' Nothing string adds nothing between its commas.
            ClsAcNew.m_sPassword = M_Pwd + ",###" + m_sSuff_GD + "," + m_sWs_JH + "," + m_sLJFS_JH + "," + m_sBHFS_JH
            cmmStar(cnndata, "UpdateMode")
            cmmdata.Parameters.Add("@Mode", SqlDbType.SmallInt).Value = m_iMode
            cmmEnd(UpdateMode)

            ' Restores the shared password so later wrappers send it without the appended strings.
            ClsAcNew.m_sPassword = M_Pwd
        End Function
    End Class
    ''' <summary>
    ''' Writes one extra field of record CID by position; UpOFile calls it once per field.
    ''' </summary>
    Public Class Cls_UpdateOtherField
        Inherits ClsAcNec
        Private m_iSequence As Short, m_sName As String, m_sOfType As String, m_sSubItems As String, m_sValue As String
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return m_sName
            End Get
            Set(ByVal Value As String)
                m_sName = Value
            End Set
        End Property
        Public Property OfType() As String
            Get
                Return m_sOfType
            End Get
            Set(ByVal Value As String)
                m_sOfType = Value
            End Set
        End Property
        Public Property SubItems() As String
            Get
                Return m_sSubItems
            End Get
            Set(ByVal Value As String)
                m_sSubItems = Value
            End Set
        End Property
        Public Property Value() As String
            Get
                Return m_sValue
            End Get
            Set(ByVal Value As String)
                m_sValue = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns the affected-row count of UpdateOtherField; empty strings are sent as empty, not
        ''' NULL.
        ''' </summary>
        Public Function UpdateOtherField(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "UpdateOtherField")
            With cmmdata.Parameters
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@OfType", SqlDbType.VarChar).Value = m_sOfType
                .Add("@SubItems", SqlDbType.VarChar).Value = m_sSubItems
                .Add("@Value", SqlDbType.VarChar).Value = m_sValue
            End With
            cmmEnd(UpdateOtherField)
        End Function
    End Class

    ''' <summary>
    ''' Sends a property value and its sub-value for record CID to UpdateProp.
    ''' </summary>
    Public Class Cls_UpdateProp
        Inherits ClsAcNec
        Private m_sProp As String, m_sPropSub As String
        Public Property Prop() As String
            Get
                Return m_sProp
            End Get
            Set(ByVal Value As String)
                m_sProp = Value
            End Set
        End Property
        Public Property PropSub() As String
            Get
                Return m_sPropSub
            End Get
            Set(ByVal Value As String)
                m_sPropSub = Value
            End Set
        End Property

        Public Function UpdateProp(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateProp")
            cmmdata.Parameters.Add("@Prop", SqlDbType.VarChar).Value = m_sProp
            cmmdata.Parameters.Add("@PropSub", SqlDbType.VarChar).Value = m_sPropSub
            cmmEnd(UpdateProp)

        End Function
    End Class

    Public Class Cls_WriteFile
        Inherits ClsAcNew
        Protected m_iCID As Integer
        ''' <summary>
        ''' Batch is a Short, which the 1 to 9999 range from rsToBin fits.
        ''' </summary>
        Private m_sTableName As String, m_sSequence As Short, m_iBatch As Short
        Public Property CID() As Integer
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Public Property TableName() As String
            Get
                Return m_sTableName
            End Get
            Set(ByVal Value As String)
                m_sTableName = Value
            End Set
        End Property

        Public Property Sequence() As Short
            Get
                Return m_sSequence
            End Get
            Set(ByVal Value As Short)
                m_sSequence = Value
            End Set
        End Property


        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the affected-row count; rsToBin does not check it.
        ''' </summary>
        Public Function WriteFile(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "WriteFile")
            ' Appends the sequence after a comma only when it is nonzero: "tbl" with Sequence 3
            ' gives "tbl,3", with Sequence 0 just "tbl".
            cmmdata.Parameters.Add("@TableName", SqlDbType.VarChar).Value = m_sTableName + IIf(m_sSequence = Nothing, "", "," & CStr(m_sSequence))
            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = m_iCID
            cmmdata.Parameters.Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
            cmmEnd(WriteFile)

        End Function
    End Class
    ''' <summary>
    ''' Sets one named field of record ID to a new value through ReFieldValue and returns the
    ''' affected-row count.
    ''' </summary>
    Public Class Cls_ReFieldValue
        Inherits ClsAcNew
        Private m_iID As Integer, m_sFieldName As String, m_sFieldValue As String
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        Public Property FieldName() As String
            Get
                Return m_sFieldName
            End Get
            Set(ByVal Value As String)
                m_sFieldName = Value
            End Set
        End Property
        Public Property FieldValue() As String
            Get
                Return m_sFieldValue
            End Get
            Set(ByVal Value As String)
                m_sFieldValue = Value
            End Set
        End Property
        Public Function ReFieldValue(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "ReFieldValue")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@FieldName", SqlDbType.VarChar).Value = m_sFieldName
                .Add("@FieldValue", SqlDbType.VarChar).Value = m_sFieldValue
            End With
            cmmEnd(ReFieldValue)
        End Function
    End Class

    ''' <summary>
    ''' Builds and opens a SqlConnection; server and database are per instance, while the login name
    ''' and password are Shared by all instances.
    ''' </summary>
    Public Class Cls_ConnectDb
        Private m_sServerName As String, m_sDatabaseName As String
        Protected Shared m_sUser_Uid As String, m_sUser_Pwd As String
        Public Property ServerName() As String
            Get
                Return m_sServerName
            End Get
            Set(ByVal Value As String)
                m_sServerName = Value
            End Set
        End Property
        Public Property DatabaseName() As String
            Get
                Return m_sDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sDatabaseName = Value
            End Set
        End Property
        Public Property User_uid() As String
            Get
                Return m_sUser_Uid
            End Get
            Set(ByVal Value As String)
                m_sUser_Uid = Value
            End Set
        End Property
        Public Property User_Pwd() As String
            Get
                Return m_sUser_Pwd
            End Get
            Set(ByVal Value As String)
                m_sUser_Pwd = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the opened connection, or Nothing when building or opening fails; the error is
        ''' logged to ErrLog.ini and not shown or rethrown.
        ''' </summary>
        Public Function Connect() As SqlConnection
            Dim cndata As SqlConnection
            Try
                Dim cb As New SqlConnectionStringBuilder()
                ' Sets the network packet size in bytes for this connection.
                cb.PacketSize = 4096
                cb.DataSource = m_sServerName
                ' With PersistSecurityInfo off, the connection's ConnectionString no longer
                ' returns the password once it is open.
                cb.PersistSecurityInfo = False
                ' Appending "" turns a Nothing database name into an empty string so the builder
                ' accepts it.
                cb.InitialCatalog = m_sDatabaseName & ""
                ' Windows login is used only when the server name equals this computer's name,
                ' ignoring case; "MYPC\SQLEXPRESS" on a machine named MYPC does not match and
                ' takes the SQL-login branch. A Nothing server name throws here and lands in the
                ' Catch.
                If SystemInformation.ComputerName.ToUpper = m_sServerName.ToUpper Then
                    cb.WorkstationID = m_sServerName
                    cb.IntegratedSecurity = True
                Else
                    ' The builder quotes each value, so a password containing ';' or quotes stays one value.
                    cb.UserID = m_sUser_Uid & ""
                    cb.Password = m_sUser_Pwd & ""
                End If
                cndata = New SqlConnection(cb.ConnectionString)
                cndata.Open()
                Connect = cndata
            Catch
                ' Section is the current time, so each failure is logged under its own timestamp.
                WritePrivateProfileStringw(Now, "ConnectDb连接错误", Err.Description, Application.StartupPath + "\ErrLog.ini")
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Tree node that picks its icons from a kind code and carries mode, kind, ids and subject for
    ''' the handlers that read it.
    ''' </summary>
    Public Class Cls_TaNode
        Inherits TreeNode

        ''' <summary>
        ''' In this declaration the type after each group applies to every name before it, so i_Mode
        ''' and i_Kind are both Byte.
        ''' </summary>
        Private i_Mode, i_Kind As Byte, i_CID, i_PID As Integer, s_Suffix, s_Subject As String, s_KyID As String

        ''' <summary>
        ''' tMode defaults to 1; tSuffix selects ImageIndex, and the single-letter codes are also
        ''' changed into the kind names kept in Suffix.
        ''' </summary>
        Public Sub New(ByVal sText As String, Optional ByVal tMode As Byte = 1, Optional ByVal tSuffix As String = "")
            MyBase.New(sText)

            ' A suffix not listed leaves ImageIndex at the TreeNode default of -1.
            Select Case tSuffix
                Case "#Db"
                    ' Only a node whose text equals this one label gets icon 11; any other "#Db"
                    ' node gets 0.
                    ImageIndex = IIf(sText = "信息门类", 11, 0)
                Case "#OrgCategory"
                    ImageIndex = 1
                    ' Mode 50 switches the org-category icon from 1 to 3.
                    If tMode = 50 Then ImageIndex = 3
                Case "#Category"
                    ImageIndex = 5
                Case "#Folder"
                    ImageIndex = 7
                Case "#Archive"
                    ImageIndex = 9
                ' Letter codes have their own icons but are stored as "#OrgCategory" or
                ' "#Category", so code testing Suffix sees only those names.
                Case "I"
                    ImageIndex = 12
                    tSuffix = "#OrgCategory"
                Case "L"
                    ImageIndex = 13
                    tSuffix = "#Category"
                Case "C"
                    ImageIndex = 14
                    tSuffix = "#Category"
                Case "E"
                    ImageIndex = 15
                    tSuffix = "#Category"
            End Select
            ' Icons 1 to 10 come in pairs with the selected icon next to them: "#Folder" shows 7
            ' and 8 when selected. Icons 0, 11 and 12 to 15 keep the same index when selected.
            SelectedImageIndex = ImageIndex + IIf(ImageIndex > 0 And ImageIndex < 11, 1, 0)
            i_Mode = tMode
            ' Holds the normalized suffix, for example "#Category" for a node created with "C".
            s_Suffix = tSuffix
            s_Subject = sText
        End Sub

        Public Property Mode() As Byte
            Get
                Return i_Mode
            End Get
            Set(ByVal Value As Byte)
                i_Mode = Value
            End Set
        End Property

        Public Property CID() As Integer
            Get
                Return i_CID
            End Get
            Set(ByVal Value As Integer)
                i_CID = Value
            End Set
        End Property

        Public Property PID() As Integer
            Get
                Return i_PID
            End Get
            Set(ByVal Value As Integer)
                i_PID = Value
            End Set
        End Property

        Public Property Suffix() As String
            Get
                Return s_Suffix
            End Get
            Set(ByVal Value As String)
                s_Suffix = Value
            End Set
        End Property

        Public Property Subject() As String
            Get
                Return s_Subject
            End Get
            Set(ByVal Value As String)
                s_Subject = Value
            End Set
        End Property

        Public Property Kind() As Byte
            Get
                Return i_Kind
            End Get
            Set(ByVal Value As Byte)
                i_Kind = Value
            End Set
        End Property

        Public Property KyID() As String
            Get
                Return s_KyID
            End Get
            Set(ByVal Value As String)
                s_KyID = Value
                ' Setting KyID to "D_ARCHIVE" forces Mode 50 and Kind 0; the icons chosen in the
                ' constructor are not changed.
                Select Case s_KyID
                    Case "D_ARCHIVE"
                        i_Mode = 50
                        i_Kind = 0
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Clears both ids to 0, leaving text, mode, kind and suffix untouched.
        ''' </summary>
        Public Sub UserResult()
            CID = 0
            PID = 0
        End Sub
    End Class
    ''' <summary>
    ''' Lists the files of category CID from GetFilelist, sending only the three base parameters.
    ''' </summary>
    Public Class Cls_GetFileList
        Inherits ClsAcNec
        Public Function GetFileList(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "GetFilelist")
            cmmEnd(GetFileList)
        End Function
    End Class
    Public Class Cls_GetFileContent
        Inherits ClsAcNec
        ''' <summary>
        ''' ImgID starts as "" so a caller that never sets it sends the table name alone.
        ''' </summary>
        Private m_sTableName As String, m_iID As Integer, m_sImgID As String = ""
        Public Property TableName() As String
            Get
                Return m_sTableName
            End Get
            Set(ByVal Value As String)
                m_sTableName = Value
            End Set
        End Property
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        Public Property ImgID() As String
            Get
                Return m_sImgID
            End Get
            Set(ByVal Value As String)
                m_sImgID = Value
            End Set
        End Property
        Public Function GetFileContent(ByVal cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "GetFileContent")
            With cmmdata.Parameters
                ' With ImgID "7" and table "t" the procedure gets "t,###7"; with ImgID "" just
                ' "t".
                .Add("@TableName", SqlDbType.VarChar).Value = m_sTableName & IIf(m_sImgID = "", "", ",###" + m_sImgID)
                .Add("@ID", SqlDbType.Int).Value = m_iID
            End With
            cmmEnd(GetFileContent)
        End Function
    End Class
    ''' <summary>
    ''' Copies one data row into per-field UpdateOtherField calls and stores text as an RTF blob,
    ''' all on the connection held in Pub3HmisToZenteNia.cnQuatatix. Set CID and tRw before calling
    ''' UpdateFields.
    ''' </summary>
    Public Class UpOFile

        ''' <summary>
        ''' One Cls_UpdateOtherField is reused for every field, so CID and anything not reset in a
        ''' branch carry over from the previous field.
        ''' </summary>
        Private dF As New Cls_UpdateOtherField, RichTxt As New RichTextBox(), by() As Byte
        ''' <summary>
        ''' The five strings are #-delimited column-name lists filled by the constructor, which
        ''' decide each field's type code.
        ''' </summary>
        Private Rs As DataTable, i As Short, Rw As DataRow, sRQ, sQB, sDH, sFS, sSZ As String
        Public Property CID() As Integer
            Get
                Return dF.CID
            End Get
            Set(ByVal Value As Integer)
                dF.CID = Value
            End Set
        End Property
        ''' <summary>
        ''' Write-only: the row can be set but not read back; UpdateFields reads it by column name.
        ''' </summary>
        Public WriteOnly Property tRw() As DataRow
            Set(ByVal Value As DataRow)
                Rw = Value
            End Set
        End Property
        ''' <summary>
        ''' Cspl gives the stored field names and Espl the row's column names at the same index, so
        ''' Espl needs at least as many entries as Cspl. Each index becomes the field's Sequence and
        ''' causes one database call.
        ''' </summary>
        Public Sub UpdateFields(ByRef Cspl() As String, ByRef Espl() As String)
            For i = 0 To Cspl.Length - 1
                dF.Sequence = i
                dF.Name = Cspl(i)
                ' DBNull becomes "" so the Value string is never DBNull.
                dF.Value = IIf(Rw(Espl(i)) Is DBNull.Value, "", Rw(Espl(i)))

                ' The # marks on both sides stop partial matches: "dj" is found as "#dj#" in the
                ' currency list but does not match "#djrq#" in the date list.
                If sRQ.IndexOf("#" & Espl(i) & "#") > -1 Then
                    dF.OfType = 3 'DateTime
                    dF.SubItems = "yyyy-M-d"
                ElseIf sQB.IndexOf("#" & Espl(i) & "#") > -1 Then
                    dF.OfType = 0
                    dF.SubItems = "￥0"
                ElseIf sDH.IndexOf("#" & Espl(i) & "#") > -1 Then
                    dF.OfType = 5
                    dF.Value = dF.Value.Trim
                ElseIf sFS.IndexOf("#" & Espl(i) & "#") > -1 Then
                    dF.OfType = 7
                    ' Only the exact text "True" becomes 1; anything else, including "", becomes
                    ' 0, stored as "1" or "0".
                    dF.Value = IIf(dF.Value = "True", 1, 0)
                ElseIf sSZ.IndexOf("#" & Espl(i) & "#") > -1 Then
                    dF.OfType = 2
                    dF.SubItems = ""
                Else
                    dF.OfType = 1
                    dF.SubItems = ""
                    ' For this column the value comes from the swxz2 column of the first row of Rs
                    ' instead of the data row, and only when Rs holds at least one row.
                    If Espl(i) = "swxz" Then
                        If Rs IsNot Nothing AndAlso Rs.Rows.Count > 0 Then
                            dF.Value = Rs.Rows(0)("swxz2")
                        End If
                    ElseIf Espl(i) = "zxbz" Then
                        ' This column is sent as a choice field whose options are the three labels
                        ' in SubItems.
                        dF.OfType = 6
                        dF.SubItems = "正在执行,已完成,尚未执行"
                        ' Codes 0, 1 and 2 become the first, second and third option label; any
                        ' other value is sent unchanged.
                        Select Case dF.Value
                            Case "0"
                                dF.Value = "正在执行"
                            Case "1"
                                dF.Value = "已完成"
                            Case "2"
                                dF.Value = "尚未执行"
                        End Select
                    End If
                End If
                ' One procedure call per field; with the ClsAcNew base these send the shared
                ' operator id and password.
                dF.UpdateOtherField(Pub3HmisToZenteNia.cnQuatatix)
            Next
        End Sub

        ''' <summary>
        ''' Stores plain text as an RTF document in TName for record CID through the byte-array
        ''' rsToBin.
        ''' </summary>
        Public Sub UptheRtf(ByVal Memotxt As String, ByVal TName As String)
            RichTxt.Text = Memotxt
            ' Clearing undo history after each load keeps the reused RichTextBox from growing its
            ' undo buffer.
            RichTxt.ClearUndo()
            RichTxt.Update()
            ' The RTF markup is ASCII with escapes, and Encoding.Default turns it into bytes using
            ' the system ANSI code page.
            by = System.Text.Encoding.Default.GetBytes(RichTxt.Rtf.ToCharArray())
            ' OperationUid is an Integer passed where a Short is expected, so it must be at most
            ' 32767.
            rsToBin(by, dF.CID, dF.OperationUid, ".rtf", TName, Pub3HmisToZenteNia.cnQuatatix)
        End Sub
        ''' <summary>
        ''' Fills the column lists that UpdateFields matches against; each list starts and ends with
        ''' # so every entry is enclosed.
        ''' </summary>
        Public Sub New()
            RichTxt.Rtf = ""
            sRQ = "#wjrq#djrq#rudangrq#gongzuorq#qsrq#zzrq#bzrq#fr_sr#lxr_sr#kgrq#htyxq#"
            sQB = "#dj#jbgongzi#tzje#htje#"
            sDH = "#ty#nbyj#ldps#clqk#lyqk#hfnr#"
            sFS = "#havedt#havelt#"
            sSZ = "#dttf#lttf#zpzs#yc#"
        End Sub
    End Class

    ''' <summary>
    ''' Reads the catalog of record CID from getcatalog, sending only the three base parameters.
    ''' </summary>
    Public Class Cls_GetCatalog
        Inherits ClsAcNec

        Public Function GetCatalog(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "getcatalog")
            cmmEnd(GetCatalog)
        End Function
    End Class
    'This class implements the IComparer interface.
    Public Class ListViewItemcomparer
        Implements System.Collections.IComparer
        ''' <summary>
        ''' Index into SubItems; 0 is the item's own text.
        ''' </summary>
        Private col As Integer = 0
        Private order As SortOrder = SortOrder.Ascending

        'Class constructors used for initilization.

        'This constructor sets the column to 0 and the sort order to ascending
        Public Sub New()
            col = 0
            order = SortOrder.Ascending
        End Sub 'New

        'This constructor takes a column number and a sort order (SortOrder.Ascending or SortOrder.Descending)
        'and sets Class variables for later use.
        Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
            col = column
            Me.order = order
        End Sub 'New


        'This is the method that actually does the comparisions of the items.
        'x and y are the ListViewItems being compared
        Public Function Compare(ByVal x As Object, ByVal y As [Object]) As Integer Implements System.Collections.IComparer.Compare

            ' Compares text, so numbers sort by characters: "10" comes before "9". A col beyond an
            ' item's subitem count throws.
            Dim return_value As Integer = -1
            'Compare the items in the appropriate column
            'of the objects being compared.
            return_value = [String].Compare( _
                                CType(x, ListViewItem).SubItems(col).Text, _
                                CType(y, ListViewItem).SubItems(col).Text)

            'Determine whether the sort order is descending.
            If order = SortOrder.Descending Then
                'Invert the value returned by String.Compare.
                return_value = return_value * -1
            End If
            Return return_value
        End Function

    End Class 'ListViewItemComparer

    ''' <summary>
    ''' Runs FilesDirInfo for a directory entry and, when exactly one row comes back, loads that
    ''' row's values into this object so the caller reads them through the properties.
    ''' </summary>
    Public Class Cls_FilesDirInfo
        Inherits ClsAcNec

        Private m_sOperation As String, m_iDID As Long, m_iSequence As Short
        ''' <summary>
        ''' Defaults send an empty directory and "." as the suffix, matching the "." that rsToBin
        ''' stores for files without a suffix.
        ''' </summary>
        Private m_sFileDir As String = "", m_sSuffix As String = "."

        Public Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
            End Set
        End Property
        Public Property DID() As Long
            Get
                Return m_iDID
            End Get
            Set(ByVal Value As Long)
                m_iDID = Value
            End Set
        End Property
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Public Property FileDir() As String
            Get
                Return m_sFileDir
            End Get
            Set(ByVal Value As String)
                m_sFileDir = Value
            End Set
        End Property
        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property

        Public Function FilesDirInfo(ByRef cnndata As SqlConnection) As DataTable

            cmmStar(cnndata, "FilesDirInfo")
            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@DID", SqlDbType.BigInt).Value = m_iDID
                ' Sequence is a Short but goes out as TinyInt, so it must be 0 to 255.
                .Add("@Sequence", SqlDbType.TinyInt).Value = m_iSequence
                .Add("@FileDir", SqlDbType.VarChar).Value = m_sFileDir
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
            End With
            cmmEnd(FilesDirInfo)

            ' Zero or several rows leave all fields as sent; with exactly one row, DID, CID,
            ' Sequence, Suffix and FileDir are replaced by the stored values.
            If Not FilesDirInfo Is Nothing AndAlso FilesDirInfo.Rows.Count = 1 Then
                With FilesDirInfo.Rows(0)
                    m_iDID = .Item("DID")
                    m_iCID = .Item("CID")
                    m_iSequence = .Item("Sequence")
                    m_sSuffix = .Item("Suffix")
                    m_sFileDir = .Item("FileDir")
                End With
            End If
        End Function
    End Class

    ''' <summary>
    ''' Reads one system parameter's value by name from GetSysPara.
    ''' </summary>
    Public Class Cls_GetSysPara
        Inherits ClsAcNew
        Private m_sSysPara As String
        Public Property SysPara() As String
            Get
                Return m_sSysPara
            End Get
            Set(ByVal Value As String)
                m_sSysPara = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns the output value, "" when it is NULL, and Nothing when the call failed or
        ''' reported zero rows.
        ''' </summary>
        Public Function GetSysPara(ByRef cnndata As SqlConnection) As String
            Dim iRet As Integer
            cmmStar(cnndata, "GetSysPara")
            With cmmdata.Parameters
                .Add("@sysPara", SqlDbType.VarChar).Value = m_sSysPara
                .Add("@sysValue", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output
            End With
            cmmEnd(iRet)
            If iRet Then
                ' DBNull becomes "" so callers get a string whenever the call succeeded.
                GetSysPara = IIf(IsDBNull(cmmdata.Parameters("@SysValue").Value), "", cmmdata.Parameters("@SysValue").Value)
            End If
        End Function
    End Class

    ''' <summary>
    ''' Writes one named system setting with its value and right code, returning the affected-row
    ''' count.
    ''' </summary>
    Public Class Cls_UpdateQuatatix_Sys
        Inherits ClsAcNew

        Private m_sInfoName As String, m_sInfoValue As String, m_iRightCode As Integer

        Public Property InfoName() As String
            Get
                Return m_sInfoName
            End Get
            Set(ByVal Value As String)
                m_sInfoName = Value
            End Set
        End Property

        Public Property InfoValue() As String
            Get
                Return m_sInfoValue
            End Get
            Set(ByVal Value As String)
                m_sInfoValue = Value
            End Set
        End Property

        Public Property RightCode() As Integer
            Get
                Return m_iRightCode
            End Get
            Set(ByVal Value As Integer)
                m_iRightCode = Value
            End Set
        End Property

        Public Function UpdateQuatatix_Sys(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "UpdateQuatatix_Sys")
            cmmdata.Parameters.Add("@InfoName", SqlDbType.VarChar).Value = m_sInfoName
            cmmdata.Parameters.Add("@InfoValue", SqlDbType.VarChar).Value = m_sInfoValue
            cmmdata.Parameters.Add("@RightCode", SqlDbType.Int).Value = m_iRightCode
            cmmEnd(UpdateQuatatix_Sys)
        End Function
    End Class

    ''' <summary>
    ''' Runs ClearFiles and stores the state text it reports.
    ''' </summary>
    Public Class Cls_ClearFiles
        Inherits ClsAcNew

        Private m_sState As String

        Public Property State() As String
            Get
                Return m_sState
            End Get
            Set(ByVal Value As String)
                m_sState = Value
            End Set
        End Property

        Public Function ClearFiles(ByRef cnndata As SqlConnection) As Integer
            Dim i As Integer

            cmmStar(cnndata, "ClearFiles")

            ' The state output is at most 10 characters.
            cmmdata.Parameters.Add("@State", SqlDbType.VarChar, 10).Direction = ParameterDirection.Output

            cmmEnd(i)

            ' A zero count, from failure or from no affected rows, records "Fail"; -1 under
            ' NOCOUNT ON still reads the output. The count is returned either way.
            If i <> 0 Then
                m_sState = cmmdata.Parameters("@State").Value
            Else
                m_sState = "Fail"
            End If

            Return i
        End Function
    End Class

End Module
