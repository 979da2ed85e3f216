Imports System.IO
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports ValviTra.ClassTo_G
Imports BraneRa.ClassTo_G
Imports ValviTra.ClassTo_A
Imports BraneRa.ClassTo_A
Imports ValviTra.ClassTo_D
Imports BraneRa.ClassTo_D
Imports ValviTra.ClassTo_U
Imports BraneRa.ClassTo_U
Imports BraneRa
Imports System.Data.SqlClient
Imports System.Web
Imports ValviTra.ClassTo_F
Imports BraneRa.ClassTo_F

Namespace ASClass
<System.Web.Services.WebService(Namespace:="http://www.archive-service.example/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class SerZaltatro
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' Shared across every request and instance: server name, database name and role account are
    ''' loaded by ReshSer, and an empty m_sCurSV means nothing is loaded yet, so each web method
    ''' calls ReshSer first and gives up if the server name is still empty. m_sDebugerr holds the
    ''' last error text that Debugerr returns.
    ''' </summary>
    Protected Shared m_sDebugerr, m_sCurSV, m_sCurDB, m_sRoleUsr, m_sRolePwd As String
    ''' <summary>
    ''' Maps a lower-cased stored procedure name to a Byte array of parameter indexes, each resolved
    ''' through AToSer.ParName; it is refilled by ReshSer and read by RequestCls, where a missing
    ''' key yields Nothing.
    ''' </summary>
    Protected Shared GetPrN As New Hashtable
    Protected Shared m_sFileSysSW As String
    Protected Shared m_sFileDir As String

    <WebMethod()> _
    Public Function Debugerr() As String

        ' Returns whatever was stored last: the error log folder path after ReshSer, or the error
        ' text and request fields that upDataFile appends when it fails.
        Debugerr = m_sDebugerr
    End Function


    <WebMethod()> _
    Public Function GetSysIni(ByVal lpName As String, ByVal keyName As String) As String
        Const ClassProName As String = "Ini文件信息获取接口"
        Dim xsIniFile As String
        Dim RetLen As Short
        Dim RetStr As String

        ' The ini file sits in the application root, so every key is read from the same
        ' SysInitVal.ini that ReshSer loads.
        xsIniFile = System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "SysInitVal.ini"

        ' GetPrivateProfileString writes into this 255-character buffer and returns the number of
        ' characters copied, so the Substring below trims the unused padding; a missing key falls
        ' back to the empty default and yields an empty result.
        RetStr = New String(" "c, 255)
        RetLen = GetPrivateProfileString(lpName, keyName, "", RetStr, 255, xsIniFile)
        GetSysIni = RetStr.Substring(0, RetLen)
        ' The name test ignores case, and with Or both comparisons always run; internal code reads
        ' these two keys through AToMod.sGetINI instead, which is why ReshSer does not use this
        ' method for them.
        If String.Compare(keyName, "RoleName", True) = 0 Or String.Compare(keyName, "RolePassword", True) = 0 Then GetSysIni = "" '角色账号不给调用者


    End Function

    <WebMethod()> _
    Public Function ReshSer() As Boolean
        Const ClassProName As String = "服务器信息刷新接口"
        Dim MyErrLogInfo As ClsTo_Zot

        Dim xsIniFile As String

        xsIniFile = System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "SysInitVal.ini"
        ' Server and database come through GetSysIni, but the role account and password must be
        ' read with AToMod.sGetINI because GetSysIni returns them blank.
        m_sCurSV = GetSysIni("login", "ServerName")
        m_sCurDB = GetSysIni("login", "DataBaseName")
        m_sRoleUsr = AToMod.sGetINI(xsIniFile, "login", "RoleName", "")
        m_sRolePwd = AToMod.sGetINI(xsIniFile, "login", "RolePassword", "")
        m_sFileSysSW = Nothing
        m_sFileDir = Nothing

        xsIniFile = System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "\ErrLog"
        ' Getcnn writes its daily error files into this folder, so it is created here before any
        ' connection is attempted.
        If Directory.Exists(xsIniFile) = False Then Directory.CreateDirectory(xsIniFile)

        m_sDebugerr = System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "\Errlog"

        MyErrLogInfo = New ClsTo_Zot
        MyErrLogInfo.ErrPath = System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "\Errlog"
        ' Reloads the stored procedure parameter map that RequestCls depends on, so a ReshSer call
        ' also picks up changes to the registered procedures.
        AToSer.ReshPrN(GetPrN, System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "\Errlog")

        ' Success depends only on the server name being non-empty; otherwise the function keeps
        ' its default False.
        If m_sCurSV <> "" Then ReshSer = True
    End Function

    <WebMethod()> _
    Public Function CurNetStr() As String
        Const ClassProName As String = "网络连接串获取接口"

        ' The first check loads the settings on demand; the second returns Nothing when the ini
        ' still has no server name.
        If m_sCurSV = "" Then ReshSer()
        If m_sCurSV = "" Then
            CurNetStr = Nothing
        Else
            ' For server "S1", database "D1" and version "2" the result is "S1|D1|||2": the two
            ' empty fields sit where an account and password would go.
            CurNetStr = m_sCurSV & "|" & m_sCurDB & "|||" & GetSysIni("login", "Version") '角色账号不给调用者：库经本服务的RequestCls等方法访问
        End If

    End Function


    ''' <summary>
    ''' Returns an open connection that uses the shared role account, or Nothing when opening fails.
    ''' SV and DB are ByRef, so a failure changes the caller's SV.
    ''' </summary>
    Public Function Getcnn(ByRef SV As String, ByRef DB As String) As SqlConnection

        Dim cnnstr As String
        Dim mycnn As SqlConnection
        ' The role account is written in front of the builder's text, and the builder quotes the
        ' data source and catalog as needed; SV & "" turns Nothing into an empty string before
        ' assignment.
        cnnstr = "packet size=4096;user id=" & m_sRoleUsr & ";pwd=""" & m_sRolePwd & """;persist security info=False;" & (New SqlConnectionStringBuilder With {.DataSource = SV & "", .InitialCatalog = DB & ""}).ConnectionString

        Try
            mycnn = New SqlConnection(cnnstr)
            mycnn.Open()
            Getcnn = mycnn

        Catch
            ' The current time replaces SV and serves as the ini section name, so each failure
            ' becomes its own section in Err_yyyy-MM-dd.err with the error text and the connection
            ' string beneath it.
            SV = Now
            WritePrivateProfileStringw(SV, "web服务中ConnectDb连接错误", Err.Description, System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "\ErrLog\Err_" & Now.ToString("yyyy-MM-dd") & ".err")
            ' Before logging, the quoted role password in the connection string is replaced by ***
            ' and the rest is written as is.
            WritePrivateProfileStringw(SV, "连接字符串", Replace(cnnstr, ";pwd=""" & m_sRolePwd & """", ";pwd=""***"""), System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "\ErrLog\Err_" & Now.ToString("yyyy-MM-dd") & ".err")
            Getcnn = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Runs any stored procedure and returns a DataSet. sta 0 returns the procedure's result sets,
    ''' sta 1 runs it without results and returns its output parameters in a one-row "OutPut" table,
    ''' and any other sta value returns an empty DataSet. Nothing means the settings could not be
    ''' loaded, the procedure has no parameter map, or execution failed.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Function RequestCls(ByVal SV As String, ByVal DB As String, ByVal SPName As String, ByVal sValue() As String, ByVal sta As Short) As System.Data.DataSet
        Const ClassProName As String = "通用查询接口"

        Dim SPInPutType() As Byte
        Dim RequestCmd As SqlCommand
        Dim SPMypcnn As SqlConnection
        Dim cmdstr As String
        Dim i As Short, nFlag As Byte
        Dim par As SqlParameter
        Dim dt As DataTable = Nothing
        Dim sParName As String()
        Dim sParColumn As String

        If m_sCurSV = "" Then ReshSer()
        If m_sCurSV = "" Then RequestCls = Nothing : Exit Function
        ' For "getfilecontent", sValue holds user id, password, catalog id, table flag and
        ' sequence in positions 0 to 4. For table flag "files" or "files_ext", file system mode
        ' on, and a catalog Mode of 80 or below, the content is read from disk; every other case
        ' falls through to the normal procedure call.
        If SPName = "getfilecontent" Then

            Dim conCls As New ServerCon
            Dim ld, sd As Int64
            Dim cd As String
            Dim TableNameOrFileFlag As String, SeqOrFileNum As Integer, wsCon As WebSerCon

            ' CLng and CInt throw on non-numeric text, and fewer than five elements throws too;
            ' nothing catches this outside the Try below.
            sd = CLng(sValue(0)) : cd = sValue(1) : ld = CLng(sValue(2)) : TableNameOrFileFlag = (sValue(3)) : SeqOrFileNum = CInt(sValue(4))

            If TableNameOrFileFlag.ToLower = "files" Or TableNameOrFileFlag.ToLower = "files_ext" Then

                wsCon = New WebSerCon
                wsCon.SvName = SV : wsCon.DbName = DB : wsCon.UserId = sd : wsCon.UserPsw = cd
                If FileSysSW(wsCon) = True Then
                    Dim tab As DataTable

                    tab = GetCatlog(wsCon, ld)

                    ' Rows(0) assumes the catalog lookup found the id; Mode 80 is still served
                    ' from disk, while 81 goes to the stored procedure.
                    If CInt(tab.Rows(0)("Mode")) <= 80 Then
                        RequestCls = GetFileList_Dir(wsCon, ld, SeqOrFileNum).DataSet
                        Exit Function
                    End If

                End If

            End If

        End If

        ' A Hashtable returns Nothing for an unknown key, so an unregistered procedure leaves
        ' SPInPutType empty here.
        SPInPutType = GetPrN(SPName.ToLower)

        If SPInPutType Is Nothing And Not sValue Is Nothing Then

            ' The fallback works only for unregistered procedures given exactly two or three
            ' values, mapping them to parameter indexes 0 and 1, or 0, 1 and 2; any other length
            ' stays unmapped.
            If sValue.Length = 2 Then ReDim SPInPutType(1) : SPInPutType(0) = 0 : SPInPutType(1) = 1
            If sValue.Length = 3 Then ReDim SPInPutType(2) : SPInPutType(0) = 0 : SPInPutType(1) = 1 : SPInPutType(2) = 2

        End If
        If SPInPutType Is Nothing Then RequestCls = Nothing : Exit Function '未登记的存储过程只带调用者的用户号和密码执行，由过程自行核对

        ' Getcnn may return Nothing; executing the command without a connection then throws, the
        ' Catch below handles it, and the caller gets Nothing.
        SPMypcnn = Getcnn(SV, DB)
        RequestCmd = New SqlCommand(SPName, SPMypcnn)

        dt = Nothing
        ' Long-running procedures get 300 seconds instead of the 30-second default.
        RequestCmd.CommandTimeout = 300
        RequestCmd.CommandType = CommandType.StoredProcedure

        Try
            If Not SPInPutType Is Nothing Then
                For i = 0 To SPInPutType.Length - 1
                    ' Each ParName entry has the form "name-flag": the low seven bits of the flag
                    ' give the SqlDbType and bit 0x80 marks an output parameter. For "Ret-150",
                    ' 150 And &H7F is 22 (VarChar) and 150 And &H80 is nonzero, giving output
                    ' parameter @Ret.
                    sParName = AToSer.ParName(SPInPutType(i)).Split("-")
                    cmdstr = "@" & sParName(0) : nFlag = CByte(sParName(1))
                    par = New SqlParameter(cmdstr, CType(nFlag And &H7FS, SqlDbType), 0)

                    If (nFlag And &H80S) Then
                        If (dt Is Nothing) Then dt = New DataTable()

                        ' Each output parameter also becomes a column of dt under its "@" name, so
                        ' after execution the value can be copied by the same name.
                        dt.Columns.Add(cmdstr)
                        par.Direction = ParameterDirection.Output
                        ' Variable-length output parameters need a size, so VarChar outputs get
                        ' 100 characters; all other types keep size 0.
                        If par.SqlDbType = SqlDbType.VarChar Then par.Size = 100

                    Else
                        ' Values are taken from sValue by the same position i as the map, so
                        ' output parameters still use up a slot in sValue that is never read. The
                        ' literal "*null*" is sent as DBNull.
                        par.Value = IIf(sValue(i) = "*null*", DBNull.Value, sValue(i))

                    End If

                    RequestCmd.Parameters.Add(par)
                    par = Nothing

                Next

            End If

            Dim RequestDs As DataSet
            RequestDs = New DataSet

            ' Only sta 1 collects output parameters; with sta 0 the adapter fills one table per
            ' result set and any outputs are dropped.
            If sta = 0 Then
                Dim RequestDp As SqlClient.SqlDataAdapter
                RequestDp = New SqlClient.SqlDataAdapter(RequestCmd)
                RequestDp.Fill(RequestDs)
            ElseIf sta = 1 Then

                RequestCmd.ExecuteNonQuery()
                If (Not dt Is Nothing) Then
                    dt.TableName = "OutPut"
                    ' One row is enough because each output parameter has a single value; the loop
                    ' below fills it column by column from the executed command.
                    dt.Rows.Add(dt.NewRow())

                    For i = 0 To dt.Columns.Count - 1
                        sParColumn = dt.Columns(i).ColumnName
                        dt.Rows(0)(sParColumn) = RequestCmd.Parameters.Item(sParColumn).Value
                    Next

                    RequestDs.Tables.Add(dt)

                End If

            End If

            RequestCls = RequestDs
        Catch ex As Exception
            ' Any failure in parameter building or execution is logged together with the command,
            ' and the caller gets Nothing instead of a partial DataSet.
            AToSer.WriteErrLog(RequestCmd, System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "Errlog", "远程连接")
            RequestCls = Nothing
        End Try
        ' Both statements after Then belong to the single-line If, so the command is disposed only
        ' when a connection exists.
        If Not SPMypcnn Is Nothing Then SPMypcnn.Close() : RequestCmd.Dispose()

    End Function

    ''' <summary>
    ''' Receives a file in chunks. Suffix has the form "extension|chunkIndex|totalLength"; chunk
    ''' index 1 or a buffer as long as the total marks the first piece. The result echoes the chunk
    ''' index, becomes 32767 when the last chunk (index 32766) is stored, and is 0 on failure or
    ''' when settings are missing.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Function upDataFile(ByVal SV As String, ByVal DB As String, ByVal Uid As Integer, ByVal Psw As String, ByVal ID As Integer, _
    ByVal Sequence As Short, ByVal TableName As String, ByVal Batch As Short, ByVal Temp As String, ByVal Suffix As String, ByVal buf() As Byte) As Short
        Const ClassProName As String = "文件数据内容上载接口"
        Dim ssfi As Short = 0
        Dim mySqlConn As SqlConnection

        If m_sCurSV = "" Then ReshSer()
        If m_sCurSV = "" Then upDataFile = 0 : Exit Function

        mySqlConn = Getcnn(SV, DB)

        Try

            Dim LengthTag As Long
            Dim FileSuffixName As String
            ' For ".pdf|1|2048" the suffix is ".pdf", ssfi is 1 and LengthTag is 2048; fewer than
            ' three fields, or non-numeric ones, throw into the outer Catch.
            FileSuffixName = Suffix.Split("|")(0)
            ssfi = CShort(Suffix.Split("|")(1))
            LengthTag = CLng(Suffix.Split("|")(2))
            ' Chooses disk storage when file system mode is on and the catalog Mode is 80 or
            ' below; otherwise the chunks go into temporary database content.
            If isFileSysSW(Uid, Psw, ID, mySqlConn) = True Then

                Dim FilesDirInfo As New Cls_FilesDirInfo
                Dim dt As DataTable

                ' Looks up an existing file record for this catalog id and sequence before
                ' deciding whether to add or update.
                FilesDirInfo.Operation = "GetCIDSeq"
                FilesDirInfo.Sequence = Sequence
                FilesDirInfo.OperationUid = Uid
                FilesDirInfo.Password = Psw
                FilesDirInfo.CID = ID
                FilesDirInfo.DID = 0
                FilesDirInfo.FileDir = ""
                FilesDirInfo.Suffix = ""
                dt = FilesDirInfo.FilesDirInfo(mySqlConn)
                ' Only the first chunk, or a file sent in one piece, creates the record or updates
                ' its suffix; an empty suffix is stored as ".".
                If ssfi = 1 Or LengthTag = buf.Length Then

                    If dt.Rows.Count = 0 Then
                        FilesDirInfo.Operation = "Add"
                        FilesDirInfo.FileDir = GetNewFileDir(ID, Sequence)
                        FilesDirInfo.Suffix = IIf(FileSuffixName = "", ".", FileSuffixName)
                        dt = FilesDirInfo.FilesDirInfo(mySqlConn)
                    Else
                        If FilesDirInfo.Suffix <> FileSuffixName Then
                            FilesDirInfo.Suffix = IIf(FileSuffixName = "", ".", FileSuffixName)
                            FilesDirInfo.Operation = "Update"
                            dt = FilesDirInfo.FilesDirInfo(mySqlConn)
                        End If

                    End If
                End If
                If dt.Rows.Count > 0 Then
                    ' The disk root comes from the Application entry that isFileSysSW filled under
                    ' the key "FileSysDir_SERVER_DATABASE", with the record's relative FileDir
                    ' appended.
                    Dim fio As New FileInfo(GetParameters("FileSysDir_" & mySqlConn.DataSource.ToUpper & "_" & mySqlConn.Database.ToUpper) & FilesDirInfo.FileDir)
                    If fio.Directory.Exists = False Then fio.Directory.Create()
                    Dim fios As FileStream

                    ' The first chunk truncates the file and every later chunk appends to it, so
                    ' chunks must arrive in order.
                    If ssfi = 1 Or LengthTag = buf.Length Then
                        fios = fio.Open(System.IO.FileMode.Create, System.IO.FileAccess.Write)
                    Else
                        fios = fio.Open(System.IO.FileMode.Append, System.IO.FileAccess.Write)
                    End If

                    Try
                        fios.Write(buf, 0, buf.Length)
                        fios.Flush()
                    Finally
                        fios.Close()
                    End Try
                    ' 32766 marks the final chunk and is reported as 32767; any other index is
                    ' echoed back.
                    upDataFile = IIf(ssfi = 32766, 32767, ssfi)


                End If

                dt.Dispose()

            Else
                If ssfi = 1 Or LengthTag = buf.Length Then
                    ' On the first chunk a declared total length of 0 reports completion at once,
                    ' and Exit Try skips every later step straight to closing the connection.
                    If LengthTag = 0 Then upDataFile = 32767 : Exit Try
                    ' The first chunk registers a temporary file entry with the total size, batch
                    ' and temp key, which the content calls below use to find it.
                    Dim addFileTemp As New Cls_AddFileTemp
                    With addFileTemp
                        .Batch = Batch
                        .ID = ID
                        .OperationUid = Uid
                        .Password = Psw
                        .Size = LengthTag
                        .Suffix = IIf(FileSuffixName = "", ".", FileSuffixName)
                        .Temp = Temp
                        .AddFileTemp(mySqlConn)
                    End With

                End If

                ' The connection must be open for the content and writefile calls that follow.
                If mySqlConn.State <> ConnectionState.Open Then mySqlConn.Open()

                ' A nonzero result from storing the block makes the return value the chunk index;
                ' otherwise it stays 0, which also keeps the final writefile step from running.
                If buf.Length > 0 Then
                    Dim upDataFileTempContent As New Cls_UpdateFileTempContent
                    With upDataFileTempContent
                        .Batch = Batch
                        .ID = ID
                        .OperationUid = Uid
                        .Password = Psw
                        .Suffix = IIf(FileSuffixName = "", ".", FileSuffixName)
                        .Temp = Temp
                        .block = buf
                        If .UpdateFileTempContent(mySqlConn) <> 0 Then upDataFile = ssfi
                    End With
                End If

                ' Reaching 32766 here means the final chunk was stored, so writefile is called to
                ' move the assembled temporary content into the target table.
                If upDataFile = 32766 Then
                    Dim useWFCmd As New SqlCommand("writefile", mySqlConn)
                    Try
                        useWFCmd.CommandType = CommandType.StoredProcedure

                        With useWFCmd.Parameters
                            .Add("@OperationUid", SqlDbType.Int).Value = Uid
                            .Add("@Pslwd", SqlDbType.VarChar).Value = Psw
                            .Add("@ID", SqlDbType.Int).Value = ID
                            ' A sequence of 0 sends the bare table name; sequence 3 with table
                            ' "Files" sends "Files,3".
                            .Add("@TableName", SqlDbType.VarChar).Value = TableName + IIf(Sequence = 0, "", "," & CStr(Sequence))
                            .Add("@Batch", SqlDbType.SmallInt).Value = Batch

                            ' The affected row count is used as a Boolean: any nonzero count,
                            ' including -1 when the procedure reports no count, gives 32767, and 0
                            ' gives 0.
                            If useWFCmd.ExecuteNonQuery Then upDataFile = 32767 Else upDataFile = 0
                        End With


                    Catch ex As Exception
                        m_sDebugerr = Err.Description & "<AAAAAA>"
                        AToSer.WriteErrLog(useWFCmd, HttpContext.Current.Request.PhysicalApplicationPath & "\Errlog", m_sDebugerr)
                        upDataFile = 0

                    End Try
                    useWFCmd.Dispose()
                End If

            End If


        Catch ex As Exception
            ' Appends the request fields, with the password masked, to the shared debug text that
            ' Debugerr returns; the return value keeps whatever was assigned before the exception.
            m_sDebugerr = m_sDebugerr & vbCrLf & "|" & SV & "|" & DB & "|" & Uid & "|" & "***" & "|" & ID & "|" & Sequence & "|" & TableName & "|" & Batch & "|" & Temp & "|" & Suffix & "|" & vbCrLf & Err.Description

        End Try

        If Not mySqlConn Is Nothing Then mySqlConn.Close()

    End Function

    ''' <summary>
    ''' Collects catalog rows for several ids into one DataSet, taking the ids either from a
    ''' comma-separated list or from an XML file saved earlier for this user, client address and
    ''' table.
    ''' </summary>
    <WebMethod()> _
    Public Function readFormXML(ByVal SV As String, ByVal DB As String, ByVal UID As Integer, ByVal PSW As String, ByVal TableName As String, ByVal CIDS As String) As System.Data.DataSet
        Dim getCatalogCom As ClassTo_G.Cls_GetCatalog
        Dim mycnn As SqlConnection
        Dim AllCataInfo As DataSet
        If m_sCurSV = "" Then ReshSer()
        If m_sCurSV = "" Then readFormXML = Nothing : Exit Function

        mycnn = Getcnn(SV, DB)
        getCatalogCom = New ClassTo_G.Cls_GetCatalog
        AllCataInfo = New DataSet

        With getCatalogCom
            .OperationUid = UID
            .Password = PSW
            If .ErrPath = "" Then .ErrPath = System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "Errlog"
        End With

        If CIDS = "no" Then
            Dim dsCIDs As DataSet = New DataSet
            Dim templateDir As String = Environment.GetFolderPath(Environment.SpecialFolder.Templates)
            Dim iip As String = System.Web.HttpContext.Current.Request.UserHostAddress.ToString.Replace(".", "_").Replace(":", "_")

            If templateDir = "" Then templateDir = System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "FileTemp"
            If System.IO.File.Exists(templateDir & "\\" & UID.ToString & "_" & iip & "_" & TableName & ".XML") Then dsCIDs.ReadXml(templateDir & "\\" & UID.ToString & "_" & iip & "_" & TableName & ".XML")

            ' A missing file leaves dsCIDs with no tables, and the result is then an empty
            ' DataSet; otherwise the ID column of the first table drives the lookups.
            If dsCIDs.Tables.Count > 0 Then

                Dim i As Short, dt As DataTable

                dt = dsCIDs.Tables(0)

                Try
                    For i = 0 To dt.Rows.Count - 1
                        getCatalogCom.CID = dt.Rows(i)("ID")
                        Dim dts As DataTable = getCatalogCom.GetCatalog(mycnn)
                        ' Merge adds each id's rows to the result; an exception stops the loop,
                        ' but the rows merged so far are still returned.
                        AllCataInfo.Merge(dts)
                    Next
                Catch ex As Exception

                    WritePrivateProfileStringw(Now, "XML列表获取错误", Err.Description, System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "Errlog\Ser_" & Now.ToShortDateString.Replace("/", "-") & ".err")
                End Try

            End If
        Else

            Dim tmpCIDs As String = CIDS
            Dim cDb() As String, i As Short

            ' "12,15" gives two catalog lookups; an element that cannot be converted to an id
            ' throws, is logged, and leaves a partial result.
            cDb = tmpCIDs.Split(",")
            Try
                For i = 0 To cDb.Length - 1
                    getCatalogCom.CID = cDb(i)
                    Dim dts As DataTable = getCatalogCom.GetCatalog(mycnn)
                    AllCataInfo.Merge(dts)
                Next
            Catch ex As Exception

                WritePrivateProfileStringw(Now, "选中项列表获取错误", Err.Description, System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "Errlog\Ser_" & Now.ToShortDateString.Replace("/", "-") & ".err")

            End Try


        End If

        readFormXML = AllCataInfo

        If Not mycnn Is Nothing Then mycnn.Close()

    End Function

    <WebMethod()> _
    Public Function GetFile(ByVal filePath As String) As Byte()
        Dim fileByte() As Byte = Nothing
        Try

            Dim fi As FileInfo
            Dim fs As FileStream
            ' The root is made absolute and given a trailing separator, so the prefix test below
            ' compares whole folder names.
            Dim basePath As String = Path.GetFullPath(HttpContext.Current.Request.PhysicalApplicationPath)
            If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString) Then basePath &= Path.DirectorySeparatorChar
            Dim fullPath As String = Path.GetFullPath(basePath & filePath)
            ' A relative path that resolves outside the root returns Nothing: with root "C:\app\",
            ' "..\other.txt" resolves to "C:\other.txt", which lacks the prefix.
            If Not fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then Return Nothing
            fi = New FileInfo(fullPath)
            If fi.Exists = True Then
                fs = fi.OpenRead()
                Try
                    ' An empty file, a missing file, and any exception all leave fileByte as
                    ' Nothing, never a zero-length array.
                    If fs.Length > 0 Then
                        ReDim fileByte(fs.Length - 1)
                        fs.Position = 0
                        fs.Read(fileByte, 0, fs.Length)
                    End If
                Finally
                    fs.Close()
                End Try
            End If

        Catch

        End Try

        GetFile = fileByte

    End Function

    <WebMethod()> _
    Public Function GetDiskFolder(ByVal filePath As String) As DataSet
        Dim dtDiskFolder As New DataTable
        Dim drFolder As DataRow
        Dim DiskFolderDs As DataSet

        dtDiskFolder.Columns.Add("Name")
        dtDiskFolder.Columns.Add("Type")
        dtDiskFolder.Columns.Add("Path")
        ' Only an empty filePath lists anything: one row per logical drive, with "Dirve" as the
        ' type and the drive root such as "C:\" as both name and path. Any other filePath returns
        ' the empty three-column table.
        If filePath = "" Then

            Dim i As Short
            For i = 0 To System.Environment.GetLogicalDrives.Length - 1
                drFolder = dtDiskFolder.NewRow
                drFolder("Name") = System.Environment.GetLogicalDrives()(i)
                drFolder("Type") = "Dirve"
                drFolder("Path") = drFolder("Name")
                dtDiskFolder.Rows.Add(drFolder)

            Next
        End If
        DiskFolderDs = New DataSet
        DiskFolderDs.Tables.Add(dtDiskFolder)
        GetDiskFolder = DiskFolderDs

    End Function

#Region "Deal BLOB by fileStream"

#Region "upDataFile"

    ''' <summary>
    '''使用文件流处理存入数据库Blob字段问题
    ''' </summary>
    Public Function upDataFileDir(ByVal UserCon As WebSerCon, ByVal ID As Integer, ByVal Sequence As Short, ByVal TableName As String, ByVal Batch As Short, ByVal Temp As String, _
   ByVal Suffix As String, ByVal buf() As Byte) As Short

        ' Writes the whole buffer to disk at once, unlike upDataFile, which works in chunks. An
        ' existing record is overwritten in place and gets its suffix updated; a new record is
        ' added first. Batch is returned unchanged in every case.
        Dim dt As DataTable

        Dim conCls As New ServerCon
        ' Uses ServerCon.GetSqlConn rather than Getcnn, so the connection settings come from
        ' ServerCon and not from the shared role account.
        Dim mySqlConn As SqlConnection = conCls.GetSqlConn(UserCon.SvName, UserCon.DbName)

        Dim FilesDirInfo As New Cls_FilesDirInfo

        FilesDirInfo.Operation = "GetCIDSeq"
        FilesDirInfo.CID = ID
        FilesDirInfo.DID = 0
        FilesDirInfo.Sequence = Sequence
        FilesDirInfo.OperationUid = UserCon.UserId
        FilesDirInfo.Password = UserCon.UserPsw
        FilesDirInfo.FileDir = ""
        FilesDirInfo.Suffix = ""
        dt = FilesDirInfo.FilesDirInfo(mySqlConn)


        If dt.Rows.Count > 0 Then
            ' The target path is the cached file system root plus the record's stored Filedir
            ' column.
            writeFileSer(FileSysDir(UserCon) & dt.Rows(0)("Filedir").ToString, buf)

            If FilesDirInfo.Suffix <> Suffix Then
                FilesDirInfo.Suffix = Suffix
                FilesDirInfo.Operation = "Update"
                FilesDirInfo.FilesDirInfo(mySqlConn)

            End If
        Else
            FilesDirInfo.Operation = "Add"
            FilesDirInfo.FileDir = GetNewFileDir(ID, Sequence)
            FilesDirInfo.Suffix = Suffix
            ' The file is written only when the Add call returns a table; otherwise no file is
            ' created and the method still returns Batch.
            If FilesDirInfo.FilesDirInfo(mySqlConn) Is Nothing = False Then writeFileSer(FileSysDir(UserCon) & FilesDirInfo.FileDir, buf)

        End If

        mySqlConn.Close()
        Return Batch

    End Function


    ''' <summary>
    ''' Reads the file system switch from the Application cache under "FileSysSW_SERVER_DATABASE" in
    ''' upper case, loading and caching it from the database when empty. "on" or "true" in any case
    ''' turns it on; an empty database value is cached as empty and fetched again on the next call.
    ''' </summary>
    Public Function FileSysSW(ByVal UserCon As WebSerCon) As Boolean

        FileSysSW = False

        Dim FSS As String = GetParameters("FileSysSW_" & UserCon.SvName.ToUpper & "_" & UserCon.DbName.ToUpper)

        If FSS = String.Empty Then
            FSS = GetSysPara(UserCon, "FileSysSW")
            System.Web.HttpContext.Current.Application("FileSysSW_" & UserCon.SvName.ToUpper & "_" & UserCon.DbName.ToUpper) = FSS
        End If

        If FSS.ToLower = "on" Or FSS.ToLower = "true" Then FileSysSW = True

    End Function

    ''' <summary>
    ''' Decides whether a catalog id is stored on disk. The switch and root directory are cached
    ''' under the connection's upper-cased data source and database, and both are reloaded when
    ''' either is missing. Only "on" enables disk mode here, not "true"; then catalog Mode 80 gives
    ''' True and 81 gives False, and a missing catalog row gives False.
    ''' </summary>
    Public Function isFileSysSW(ByVal Uid As Integer, ByVal Psw As String, ByVal CID As Integer, ByVal cnn As SqlConnection) As Boolean
        Const ClassProName As String = "判断操作目录表还是操作文件系统"
        Dim GetSysParaInfo As ClassTo_G.Cls_GetSysPara
        Dim getCatalogCom As ClassTo_G.Cls_GetCatalog
        Dim dt As DataTable
        ' This key has the same form that upDataFile uses to read the root directory, so these
        ' cached entries are what it finds there.
        Dim sSysKey As String = "_" & cnn.DataSource.ToUpper & "_" & cnn.Database.ToUpper
        Dim sFileSysSW As String = GetParameters("FileSysSW" & sSysKey)
        If sFileSysSW = String.Empty OrElse GetParameters("FileSysDir" & sSysKey) = String.Empty Then
            GetSysParaInfo = New ClassTo_G.Cls_GetSysPara

            GetSysParaInfo.OperationUid = Uid
            GetSysParaInfo.Password = Psw
            GetSysParaInfo.sysPara = "FileSysSW"
            sFileSysSW = GetSysParaInfo.GetSysPara(cnn).ToLower
            GetSysParaInfo.sysPara = "FileSysDir"
            System.Web.HttpContext.Current.Application("FileSysDir" & sSysKey) = GetSysParaInfo.GetSysPara(cnn)
            System.Web.HttpContext.Current.Application("FileSysSW" & sSysKey) = sFileSysSW
        End If

        If sFileSysSW.ToLower = "on" Then

            getCatalogCom = New ClassTo_G.Cls_GetCatalog
            getCatalogCom.OperationUid = Uid
            getCatalogCom.Password = Psw
            getCatalogCom.CID = CID
            dt = getCatalogCom.GetCatalog(cnn)

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then

                    isFileSysSW = CShort(dt.Rows(0)("Mode")) <= 80

                Else
                    isFileSysSW = False
                End If
            Else
                isFileSysSW = False
            End If

        Else
            isFileSysSW = False
        End If
    End Function

    ''' <summary>
    ''' Same cache-then-database pattern as FileSysSW, keyed by "FileSysDir_SERVER_DATABASE"; the
    ''' result is prefixed directly to the stored relative FileDir.
    ''' </summary>
    Public Function FileSysDir(ByVal UserCon As WebSerCon) As String

        Dim FSD As String = GetParameters("FileSysDir_" & UserCon.SvName.ToUpper & "_" & UserCon.DbName.ToUpper)

        If FSD = String.Empty Then
            FSD = GetSysPara(UserCon, "FileSysDir")
            System.Web.HttpContext.Current.Application("FileSysDir_" & UserCon.SvName.ToUpper & "_" & UserCon.DbName.ToUpper) = FSD
        End If

        Return FSD

    End Function

    ''' <summary>
    ''' Application state is shared by every session of the application, so a value cached by one
    ''' caller is seen by all; an absent entry reads as String.Empty.
    ''' </summary>
    Protected Function GetParameters(ByVal ParameterName As String) As String

        If System.Web.HttpContext.Current.Application(ParameterName) Is Nothing Then

            Return String.Empty

        Else

            Return CStr(System.Web.HttpContext.Current.Application(ParameterName))

        End If

    End Function

    ''' <summary>
    ''' Opens its own connection for this single lookup and closes it afterwards, so callers need no
    ''' open connection.
    ''' </summary>
    Public Function GetSysPara(ByVal UserCon As WebSerCon, ByVal SysPara As String) As String

        Dim sysParaCls As New ClassTo_G.Cls_GetSysPara
        Dim conCls As New ServerCon

        Dim mySqlConn As SqlConnection = conCls.GetSqlConn(UserCon.SvName, UserCon.DbName)
        With sysParaCls

            .OperationUid = UserCon.UserId
            .Password = UserCon.UserPsw
            .sysPara = SysPara
            GetSysPara = .GetSysPara(mySqlConn)

        End With

        mySqlConn.Close()

    End Function


    ''' <summary>
    ''' FileMode.Create truncates an existing file, so the buffer replaces the whole content. The
    ''' method returns True whenever no exception is raised; any I/O exception reaches the caller.
    ''' </summary>
    Public Function writeFileSer(ByVal FullName As String, ByVal Buf() As Byte) As Boolean
        Dim fio As New FileInfo(FullName)
        If fio.Directory.Exists = False Then fio.Directory.Create()
        Dim fios As FileStream = fio.Open(System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
        Try
        fios.Position = 0

        fios.Write(Buf, 0, Buf.Length)
        fios.Flush()
        Finally
            fios.Close()
        End Try

        Return True
    End Function

#End Region

    Public Function GetNewFileDir(ByVal CID As Int64, ByVal Seq As Short) As String
        ' Builds "\year\month\day\timestamp_CID_Seq" with no leading zeros on month and day; CID
        ' 12 with sequence 0 ends in "_12_0". Two calls in the same second for the same id and
        ' sequence give the same path.
        GetNewFileDir = "\" & Now.Year & "\" & Now.Month & "\" & Now.Day & "\" & Now.ToString("yyyyMMddhhmmss") & "_" & CID & "_" & Seq

    End Function

    ''' <summary>
    ''' Fetches file rows from "Files" when Seq is 0 and from "Files_Ext" otherwise, then fills a
    ''' Content byte column from disk. Row n is matched to sequence Seq + n, so Seq 2 with three
    ''' rows reads sequences 2, 3 and 4. Rows without a record or a file keep their original
    ''' Content.
    ''' </summary>
    Public Function GetFileList_Dir(ByVal UserCon As WebSerCon, ByVal Id As Int64, ByVal Seq As Integer) As DataTable
        Dim DT As DataTable, DtCid As DataTable

        Dim conCls As New ServerCon
        Dim mySqlConn As SqlConnection = conCls.GetSqlConn(UserCon.SvName, UserCon.DbName)

        Dim getFileContent As New Cls_GetFileContent
        getFileContent.CID = Id
        getFileContent.ID = Seq
        getFileContent.OperationUid = UserCon.UserId
        getFileContent.Password = UserCon.UserPsw
        getFileContent.TableName = IIf(getFileContent.ID = 0, "Files", "Files_Ext")
        DT = getFileContent.GetFileContent(mySqlConn)
        mySqlConn.Close()

        ' The column is added only when the procedure did not return one, so rows read from disk
        ' always have a byte-array slot.
        If DT.Columns.Contains("Content") = False Then DT.Columns.Add("Content", Type.GetType("System.Byte[]"))

        Dim dr As DataRow
        Dim FileInfo As FileStream
        Dim File_ContentBuf() As Byte
        For Each dr In DT.Rows

            ' Every row opens two more connections, one here and one inside FileSysDir when the
            ' cache is empty, and IndexOf scans the rows to find the position.
            DtCid = FilesDirInfo_GetCIDSeq(UserCon, Id, Seq + DT.Rows.IndexOf(dr))
            If DtCid.Rows.Count > 0 AndAlso System.IO.File.Exists(FileSysDir(UserCon) & DtCid.Rows(0)("FileDir")) Then

                FileInfo = New FileStream(FileSysDir(UserCon) & DtCid.Rows(0)("FileDir"), IO.FileMode.Open, FileAccess.Read)

                ' A zero-length file gives ReDim with upper bound -1, an empty array, and the Read
                ' call below then copies nothing.
                ReDim File_ContentBuf(FileInfo.Length - 1)
                FileInfo.Read(File_ContentBuf, 0, FileInfo.Length)
                FileInfo.Close()
                dr("Content") = File_ContentBuf

            End If
        Next

        Return DT

    End Function

#End Region

#Region "FilesDirInfo"
    ''' <summary>
    ''' Wraps the "GetCIDSeq" lookup with its own connection: returns the file record for a catalog
    ''' id and sequence, which GetFileList_Dir uses to find each file's path.
    ''' </summary>
    Public Function FilesDirInfo_GetCIDSeq(ByVal UserCon As WebSerCon, ByVal CId As Int64, ByVal Seq As Integer) As DataTable

        Dim nFilesDirInfo As New Cls_FilesDirInfo
        Dim DtSour As DataTable

        Dim conCls As New ServerCon
        Dim mySqlConn As SqlConnection = conCls.GetSqlConn(UserCon.SvName, UserCon.DbName)

        nFilesDirInfo.CID = CId
        nFilesDirInfo.DID = 0
        nFilesDirInfo.ErrPath = String.Empty
        nFilesDirInfo.Suffix = String.Empty
        nFilesDirInfo.FileDir = String.Empty
        nFilesDirInfo.Operation = "GetCIDSeq"
        nFilesDirInfo.OperationUid = UserCon.UserId
        nFilesDirInfo.Password = UserCon.UserPsw
        nFilesDirInfo.Sequence = Seq
        DtSour = nFilesDirInfo.FilesDirInfo(mySqlConn)

        mySqlConn.Close()
        Return DtSour

    End Function
    ''' <summary>
    ''' Adds a file record whose FileDir uses forward slashes and the same
    ''' year/month/day/timestamp_CID_Seq layout as GetNewFileDir, then returns the table from the
    ''' Add operation.
    ''' </summary>
    Public Function FilesDirInfo_Add(ByVal UserCon As WebSerCon, ByVal CId As Int64, ByVal Seq As Integer, ByVal Suffix As String) As DataTable

        Dim nFilesDirInfo As New Cls_FilesDirInfo
        Dim DtSour As DataTable

        Dim conCls As New ServerCon
        Dim mySqlConn As SqlConnection = conCls.GetSqlConn(UserCon.SvName, UserCon.DbName)

        nFilesDirInfo.CID = CId
        nFilesDirInfo.DID = 0
        nFilesDirInfo.ErrPath = String.Empty
        nFilesDirInfo.Suffix = Suffix

        nFilesDirInfo.FileDir = ("/" & Now.Year.ToString & "/" & Now.Month.ToString & "/" & Now.Day.ToString & "/" & Now.ToString("yyyyMMddhhmmss"))
        nFilesDirInfo.FileDir &= "_" & CId.ToString & "_" & Seq.ToString
        nFilesDirInfo.Operation = "Add"
        nFilesDirInfo.OperationUid = UserCon.UserId
        nFilesDirInfo.Password = UserCon.UserPsw
        nFilesDirInfo.Sequence = Seq
        DtSour = nFilesDirInfo.FilesDirInfo(mySqlConn)

        mySqlConn.Close()
        Return DtSour

    End Function
#End Region

#Region "GetCatlog"

    ''' <summary>
    ''' Returns the catalog rows for one id over a connection of its own; RequestCls reads the Mode
    ''' column of the first row to choose disk or database.
    ''' </summary>
    Public Function GetCatlog(ByVal UserCon As WebSerCon, ByVal Cid As Int64) As DataTable

        Dim nGetCatlog As Cls_GetCatalog
        Dim DtSour As DataTable

        Dim conCls As New ServerCon

        Dim mySqlConn As SqlConnection = conCls.GetSqlConn(UserCon.SvName, UserCon.DbName)

        nGetCatlog = New Cls_GetCatalog

        With nGetCatlog

            .CID = Cid
            .ErrPath = String.Empty
            .OperationUid = UserCon.UserId
            .Password = UserCon.UserPsw

            DtSour = .GetCatalog(mySqlConn)

        End With

        mySqlConn.Close()

        Return DtSour

    End Function

#End Region

#Region "GroupIndent"
    ''' <summary>
    ''' Carries server, database, user id and password to the helper methods, and each helper opens
    ''' and closes its own connection from these values.
    ''' </summary>
    Public Structure WebSerCon
        Dim SvName As String
        Dim DbName As String
        Dim UserId As Int32
        Dim UserPsw As String

    End Structure
#End Region

End Class
End Namespace
