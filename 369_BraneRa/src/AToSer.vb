' Runs SQL Server stored procedures for the program, building each call's parameters from a lookup
' table, and writes failures to dated log files. ParName holds "name-number" descriptors, and
' ReshPrN maps lowercase procedure names to arrays of indexes into ParName. RequestCls builds that
' map on first use, then turns the indexes into parameters, executes, and returns a DataSet.
' upDataFile stores a byte buffer as a new filetemp row and then calls the writefile procedure
' with that batch number. Both route exceptions to WriteErrLog, which records the command's
' server, database and parameter values, with password-named values masked.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Public Module AToSer
    ''' <summary>
    ''' In each entry the text before the dash becomes the parameter name after an @. The number is
    ''' cast to SqlDbType after clearing bit 128, and a set bit 128 marks an output parameter; for
    ''' "UserID-136", 136 And 127 gives 8 with the output bit set. Names repeat with different
    ''' numbers, so the position, not the name, selects an entry.
    ''' </summary>
    Public ParName$() = {"OperationUid-8", "Pslwd-22", "CID-8", "UserName-22", "UserID-136", "UserID-8", "UserName-150", "UserCName-150", "LocalServerName-22", "DatabaseName-22", "ServerName-22", "ID-8", "XML-16", "StrOrder-22", "KeyX-22", "T1-22", "T2-22", "FullText-20", "OtherField-20", "Category-20", "Catalog-20", "Path-150", "Pw-16", "MjID-20", "MjName-150", "Para-16", "Para-22", "Prop-150", "RightCode-8", "IsTreeView-2", "TableName-22", "Operation-22", "IsTpls-20", "IsRecycle-20", "CategorySuffix-22", "ToID-8", "Mode-20", "QZH-22", "ArchiveNo-22", "CategoryName-22", "GeogID-22", "CategoryTag-22", "Tier-8", "Tier_Sequence-8", "TplsName-22", "OtherFieldTplsName-22", "FileTplsName-22", "CategoryTplsName-22", "RptTplsName-22", "RecycleBinName-22", "Description-22", "Author-22", "BGQX-20", "Kind-20", "Rela-22", "State-20", "RightCode-136", "Owner-136", "IDx-8", "Tag-22", "ToFolderID-8", "Subject-22", "Suffix-22", "Size-8", "FileDate-4", "Emergency-22", "Quantity-8", "Pages-8", "ZTC-22", "FLH-22", "FromDatabaseName-22", "FromServerName-22", "FromCID-8", "sysPara-22", "sysValue-150", "DID-8", "Sequence-16", "FileDir-22", "Batch-8", "PID-8", "ContS-22", "Batch-16", "Temp-22", "XType-22", "Para1-22", "Para2-22", "Para3-22", "Para4-22"}
    ''' <summary>
    ''' Shared map, built by RequestCls on its first call; keys are lowercase procedure names.
    ''' </summary>
    Private GetPrN As Hashtable
    Public Sub ReshPrN(ByRef gPN As Hashtable, ByVal tPath$)
        If gPN Is Nothing Then gPN = New Hashtable
        If Directory.Exists(tPath) = False Then Directory.CreateDirectory(tPath)
        ' The name holds the year and unpadded month, so a new .ini file starts each month.
        tPath = tPath & "\Ser_" & Now.Year & "-" & Now.Month & ".ini"
        gPN.Clear()
        ' Each byte is an index into ParName, in the order callers supply values. For example
        ' "getpath" {2, 21} yields @CID from "CID-8" and @Path from "Path-150", which is an output
        ' because 150 has bit 128 set. An empty array means the procedure gets no parameters.
        gPN.Add("addfile", New Byte() {0, 1, 31, 36, 37, 38, 23, 40, 42, 43, 50, 51, 52, 53, 54, 55, 59, 60, 61, 62, 63, 64, 65, 66, 67, 68, 69})
        gPN.Add("addfile_ext", New Byte() {0, 1, 2, 61, 62, 63, 64})
        gPN.Add("addfiletemp", New Byte() {0, 1, 11, 63, 62, 81, 82})
        gPN.Add("addcategory", New Byte() {0, 1, 31, 32, 33, 34, 35, 36, 37, 38, 23, 39, 40, 41, 42, 43, 44, 45, 46, 47, 48, 49, 50, 51, 52, 53, 54, 55})
        gPN.Add("deletecatalog", New Byte() {0, 1, 2})
        gPN.Add("allfind", New Byte() {0, 1, 14, 15, 16, 17, 18, 19, 20, 12, 13})
        gPN.Add("allfindx", New Byte() {0, 1, 14, 15, 16, 17, 18, 19, 20, 12, 13})
        gPN.Add("filesdirinfo", New Byte() {0, 1, 2, 31, 75, 76, 62, 77})
        gPN.Add("getborrow", New Byte() {0, 1, 2})
        gPN.Add("getcatadata", New Byte() {0, 1, 2, 12, 26})
        gPN.Add("getcatalog", New Byte() {0, 1, 2})
        gPN.Add("getdaybook", New Byte() {0, 1, 2})
        gPN.Add("getdbname", New Byte() {0, 1, 9, 10})
        gPN.Add("getemergency", New Byte() {})
        gPN.Add("getexec", New Byte() {0, 1, 83, 84, 85, 86, 87})
        gPN.Add("getfile_ext", New Byte() {0, 1, 2})
        gPN.Add("getfile2disk", New Byte() {0, 1, 2})
        gPN.Add("getfilecid", New Byte() {0, 1, 79, 26, 80})
        gPN.Add("getfilecontent", New Byte() {0, 1, 2, 30, 11})
        gPN.Add("getfilelist", New Byte() {0, 1, 2})
        gPN.Add("getfindmj", New Byte() {0, 1, 22})
        gPN.Add("getgoodsin", New Byte() {0, 1, 2})
        gPN.Add("getgoodsout", New Byte() {0, 1, 2})
        gPN.Add("gethistory", New Byte() {0, 1, 2})
        gPN.Add("getmail_attach", New Byte() {0, 1, 2, 81, 76})
        gPN.Add("getmailto", New Byte() {0, 1, 2, 78})
        gPN.Add("getmjname", New Byte() {23, 24})
        gPN.Add("getorgcategory", New Byte() {0, 1, 11})
        gPN.Add("getotherfield", New Byte() {0, 1, 2, 76})
        gPN.Add("getpapers", New Byte() {0, 1, 2, 76})
        gPN.Add("getpath", New Byte() {2, 21})
        gPN.Add("getprop", New Byte() {2, 25, 27})
        gPN.Add("getright", New Byte() {0, 1, 11, 56, 57})
        gPN.Add("getrpt", New Byte() {0, 1, 2, 58, 59})
        gPN.Add("getservers", New Byte() {0, 1, 8})
        gPN.Add("getsloa_sys", New Byte() {})
        gPN.Add("getsyspara", New Byte() {0, 1, 73, 74})
        gPN.Add("getusername", New Byte() {5, 6, 7})
        gPN.Add("getuserscript", New Byte() {0, 1})
        gPN.Add("isusername", New Byte() {1, 3, 4})
        gPN.Add("menuright", New Byte() {0, 1, 2, 28, 29, 26})
        gPN.Add("opencategory", New Byte() {0, 1, 2, 12, 13})
        gPN.Add("updateotherfieldrefers", New Byte() {0, 1, 2, 70, 71, 72})
        ' Records how many procedures were registered, with the current time as the first
        ' argument.
        WritePrivateProfileStringw(Now, "本次初始化存储过程数", gPN.Count, tPath)
    End Sub

    Public Sub WriteErrLog(ByVal cmmdata As SqlCommand, ByVal tPath$, Optional ByVal m_sDebugerr$ = Nothing)
        ' Any failure while logging is swallowed, so logging never raises into the caller's error
        ' path.
        Try
            Dim i As Short
            ' Every entry for this failure is written with this one timestamp, so the entries
            ' group together in a per-day file.
            Dim sTime$ = Now
            If Directory.Exists(tPath) = False Then Directory.CreateDirectory(tPath)
            ' ToShortDateString follows the current culture; slashes are replaced so the date can
            ' sit in a file name.
            tPath = tPath & "\Ser_" & Now.ToShortDateString.Replace("/", "-") & ".err"
            If cmmdata.Connection IsNot Nothing Then
                WritePrivateProfileStringw(sTime, "服务器", cmmdata.Connection.DataSource, tPath)
                WritePrivateProfileStringw(sTime, "数据库", cmmdata.Connection.Database, tPath)
            End If
            For i = 0 To cmmdata.Parameters.Count - 1
                If IsDBNull(cmmdata.Parameters(i).Value) Then
                    WritePrivateProfileStringw(sTime, cmmdata.Parameters(i).ParameterName, "<Null>", tPath)
                ElseIf cmmdata.Parameters(i).ParameterName.ToLower = "@pslwd" OrElse cmmdata.Parameters(i).ParameterName.ToLower = "@pw" Then
                    WritePrivateProfileStringw(sTime, cmmdata.Parameters(i).ParameterName, "******", tPath)
                Else
                    WritePrivateProfileStringw(sTime, cmmdata.Parameters(i).ParameterName, CStr(cmmdata.Parameters(i).Value), tPath)
                End If
            Next
            ' Err.Description holds the message of the exception the caller has just caught,
            ' because VB sets Err on entering a Catch.
            WritePrivateProfileStringw(sTime, "存储过程" & cmmdata.CommandText & "错误", Err.Description, tPath)
            If m_sDebugerr IsNot Nothing Then
                WritePrivateProfileStringw(sTime, "Debugerr", m_sDebugerr, tPath)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' sValue is indexed by parameter position, so it needs an entry for every index in the
    ''' procedure's list, output positions included, though their values are ignored. "*null*" sends
    ''' DBNull. sta 0 returns the result sets. sta 1 runs without results and returns output
    ''' parameters as a one-row "OutPut" table. Any other sta returns an empty DataSet. A failure
    ''' returns Nothing.
    ''' </summary>
    Public Function RequestCls(ByVal cnn As SqlConnection, ByVal SPName$, ByVal sValue$(), ByVal sta As Short, ByRef ErrPath$) As DataSet
        Dim i As Integer, iType As Byte, dSet As DataSet
        Dim irp As SqlParameter
        Dim tp$()
        Dim tpn As String, OutPutTable As DataTable
        ' ErrPath is ByRef, so the default log folder is also handed back to the caller.
        If ErrPath = "" Then ErrPath = Application.StartupPath & "\ErrLog"
        If GetPrN Is Nothing Then ReshPrN(GetPrN, ErrPath)
        Dim Paras As Byte() = GetPrN(SPName.ToLower)
        ' An unregistered procedure with two values gets @OperationUid and @Pslwd, and with three
        ' values also @CID. Other lengths get no parameters.
        If Paras Is Nothing AndAlso sValue IsNot Nothing Then
            If sValue.Length = 2 Then Paras = New Byte() {0, 1}
            If sValue.Length = 3 Then Paras = New Byte() {0, 1, 2}
        End If
        Dim Spcmd As New SqlClient.SqlCommand(SPName, cnn)
        OutPutTable = Nothing
        ' Timeout in seconds.
        Spcmd.CommandTimeout = 300
        Spcmd.CommandType = CommandType.StoredProcedure
        Try
            If Paras IsNot Nothing Then
                For i = 0 To Paras.Length - 1
                    With Spcmd.Parameters
                        tp = ParName(Paras(i)).Split("-"c)
                        tpn = "@" & tp(0)
                        iType = tp(1)
                        ' The size starts at 0; only VarChar outputs are given a size below.
                        irp = New SqlParameter(tpn, iType And 127, 0)
                        If (iType And 128) Then
                            If OutPutTable Is Nothing Then OutPutTable = New DataTable
                            ' Column names keep the @, so they can later look up the matching
                            ' parameter by name.
                            OutPutTable.Columns.Add(tpn)
                            irp.Direction = ParameterDirection.Output
                            If irp.SqlDbType = SqlDbType.VarChar Then irp.Size = 100
                        Else
                            irp.Value = IIf(sValue(i) = "*null*", DBNull.Value, sValue(i))
                        End If
                        .Add(irp)
                    End With
                Next
            End If
            dSet = New DataSet
            If sta = 0 Then
                Dim Spadp As New SqlDataAdapter(Spcmd)
                Spadp.Fill(dSet)
            ElseIf sta = 1 Then
                Spcmd.ExecuteNonQuery()
                If OutPutTable IsNot Nothing Then
                    OutPutTable.TableName = "OutPut"
                    OutPutTable.Rows.Add(OutPutTable.NewRow)
                    For i = 0 To OutPutTable.Columns.Count - 1
                        tpn = OutPutTable.Columns(i).ColumnName
                        OutPutTable.Rows(0)(tpn) = Spcmd.Parameters(tpn).Value
                    Next
                    dSet.Tables.Add(OutPutTable)
                End If
            End If
            Return dSet
        Catch ex As Exception
            ' Spcmd still holds every parameter added before the failure, so the log shows how far
            ' the build got.
            WriteErrLog(Spcmd, ErrPath, "本地连接")
            ' The colon keeps Dispose inside the If, so the command is disposed only when cnn is
            ' set.
            If cnn IsNot Nothing Then cnn.Close() : Spcmd.Dispose()
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the batch number on success. It returns 0 when ExecuteNonQuery affects no rows or
    ''' when any step throws.
    ''' </summary>
    Public Function upDataFile(ByVal cnn As SqlConnection, ByVal Uid%, ByVal Psw$, ByVal ID%, ByVal Sequence As Short, ByVal TableName$, ByVal Batch As Short, ByVal Temp$, ByVal Suffix$, ByVal buf() As Byte) As Short
        Dim sSQL = "select * from filetemp"
        Dim inscmd As New SqlClient.SqlCommand(sSQL, cnn)
        Dim Spadp As New SqlClient.SqlDataAdapter(inscmd)
        Dim dst As New SqlClient.SqlCommandBuilder(Spadp)
        Dim dta As New DataTable, dRow As DataRow
        Try
            ' Only the schema is read, giving an empty DataTable whose NewRow matches filetemp's
            ' columns.
            Spadp.FillSchema(dta, SchemaType.Source)
            dRow = dta.NewRow
            dRow!id = ID
            dRow!uid = Uid
            dRow!size = buf.Length
            dRow!Suffix = IIf(Suffix = "", ".", Suffix)
            If Batch = 0 Then
                Randomize()
                ' Rnd lies in [0,1), so this gives 1 to 9999; Rnd 0.5 gives Int(4999.5 + 1) =
                ' 5000.
                Batch = Int(9999 * Rnd() + 1)
            End If
            dRow!Batch = Batch
            dRow!Temp = Temp
            ' An empty buffer leaves content unset. A Nothing buffer throws earlier at buf.Length
            ' and ends in the Catch.
            If buf.Length > 0 Then dRow!content = buf
            dta.Rows.Add(dRow)
            ' The command builder derives its INSERT from inscmd's SELECT, so this must run before
            ' inscmd is reused for writefile below.
            Spadp.Update(dta)
            With inscmd
                .CommandText = "writefile"
                .CommandType = CommandType.StoredProcedure
                Dim Parameters As SqlClient.SqlParameterCollection = .Parameters
                Parameters.Add("@OperationUid", SqlDbType.Int).Value = Uid
                Parameters.Add("@Pslwd", SqlDbType.VarChar).Value = Psw
                Parameters.Add("@ID", SqlDbType.Int).Value = ID
                ' A non-zero Sequence is appended after a comma; Sequence 3 turns TableName T into
                ' "T,3".
                Parameters.Add("@TableName", SqlDbType.VarChar).Value = TableName + IIf(Sequence = 0, "", "," & Sequence)
                Parameters.Add("@Batch", SqlDbType.SmallInt).Value = Batch
                ' A non-zero affected-row count converts to True.
                If .ExecuteNonQuery() Then Return Batch
            End With
        Catch ex As Exception
            WriteErrLog(inscmd, Application.StartupPath & "\ErrLog")
            If cnn IsNot Nothing Then cnn.Close() : inscmd.Dispose()
        End Try
    End Function
End Module
