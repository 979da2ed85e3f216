Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports BraneRa
Imports BraneRa.AToMod
Imports BraneRa.AToSer

''' <summary>
''' Publishes an ASMX web service that runs SQL Server stored procedures and stores or returns file
''' content for callers, always connecting with one role account read from SysInitVal.ini. ReshSer
''' loads the server, database and role credentials into shared fields and fills the GetPrN
''' procedure parameter map; each data method calls it first while the server name is still empty.
''' RequestCls maps caller strings onto registered procedure parameters, and upDataFile stages
''' uploads in the filetemp table before the writefile procedure. When a per server and database
''' switch is on and the catalogue Mode is 80 or less, file content is read from or written to disk
''' instead, under a root folder cached in Application state.
''' </summary>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<WebService(Namespace:="http://www.webservice-host.example/")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class SerPm
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' Shared by all requests. Keys are lower-cased procedure names; each value is a byte array
    ''' whose entries ParName turns into "name-code" strings, in the order of the values the caller
    ''' sends. ReshSer fills it through ReshPrN.
    ''' </summary>
    Protected Shared GetPrN As New Collections.Hashtable
    ''' <summary>
    ''' Filled by ReshSer. An empty m_sCurSV means nothing is loaded yet, or the ini has no
    ''' ServerName. m_sDebugerr holds the log folder after ReshSer, but upDataFile replaces it with
    ''' the last error text.
    ''' </summary>
    Protected Shared m_sDebugerr As String, m_sCurSV As String, m_sCurDB As String, m_sRoleUsr As String, m_sRolePwd As String

#Region "配置界面用的方法"
    <WebMethod()> _
    Public Function Debugerr() As String
        ' Returns whichever was stored last: the log folder path or an error description.
        Debugerr = m_sDebugerr
    End Function

    <WebMethod()> _
    Public Function GetSysIni(ByVal lpName As String, ByVal keyName As String) As String
        ' i receives the number of characters the API copied into the buffer.
        Dim strPath As String = System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "SysInitVal.ini", lpReturnedString As String, i As Int16
        ' The 255 spaces give the API a buffer to write into; only the first i characters are
        ' kept, so a ServerName of "SQL1" returns 4 and Substring(0, 4) gives "SQL1".
        lpReturnedString = New String(" "c, 255)
        i = GetPrivateProfileString(lpName, keyName, "", lpReturnedString, 255, strPath)
        GetSysIni = lpReturnedString.Substring(0, i)
        ' The role account keys are blanked for callers of this web method. ReshSer reads them
        ' through sGetINI instead, so they stay on the server.
        If String.Compare(keyName, "RoleName", True) = 0 Or String.Compare(keyName, "RolePassword", True) = 0 Then GetSysIni = "" '角色账号不给调用者
    End Function

    ''' <summary>
    ''' Only Data Source and Initial Catalog go through SqlConnectionStringBuilder, so
    ''' caller-supplied SV and DB are quoted as values and cannot add other keywords. Appending ""
    ''' turns Nothing into an empty string.
    ''' </summary>
    Private Function SafeConnPart(ByVal SV As String, ByVal DB As String) As String
        Dim csb As New SqlClient.SqlConnectionStringBuilder
        csb.DataSource = SV & ""
        csb.InitialCatalog = DB & ""
        Return csb.ConnectionString
    End Function

    ''' <summary>
    ''' Reloads the shared settings and the procedure map. It returns True only when a server name
    ''' was found; otherwise the function keeps its default of False.
    ''' </summary>
    <WebMethod()> _
    Public Function ReshSer() As Boolean
        Dim strPath As String = System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "SysInitVal.ini"
        m_sCurSV = GetSysIni("login", "ServerName")
        m_sCurDB = GetSysIni("login", "DataBaseName")
        ' The role credentials are read straight from the file with sGetINI, bypassing the
        ' blanking in GetSysIni.
        m_sRoleUsr = sGetINI(strPath, "login", "RoleName", "")
        m_sRolePwd = sGetINI(strPath, "login", "RolePassword", "")
        strPath = System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "\ErrLog"
        ' Creates the ErrLog folder so that the later ini-style log writes under it have a target.
        If Not System.IO.Directory.Exists(strPath) Then
            System.IO.Directory.CreateDirectory(strPath)
        End If
        m_sDebugerr = System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "\Errlog"
        ' Hands the shared map and the log folder to ReshPrN, which repopulates GetPrN.
        ReshPrN(GetPrN, System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "\Errlog")
        If m_sCurSV <> "" Then
            ReshSer = True
        End If
    End Function

    <WebMethod()> _
    Public Function CurNetStr() As String
        ' Loads the settings lazily on the first call. A second empty check then means the ini has
        ' no server.
        If m_sCurSV = "" Then ReshSer()
        If m_sCurSV = "" Then
            CurNetStr = Nothing
        Else
            ' With ServerName S and DataBaseName D, this returns "S|D|||" followed by Version. The
            ' fields between the bars are left empty so the role credentials are never sent.
            CurNetStr = m_sCurSV + "|" + m_sCurDB + "|||" + GetSysIni("login", "Version") '角色账号不给调用者：库经本服务的RequestCls等方法访问
        End If
    End Function

    ''' <summary>
    ''' Opens a connection as the shared role account to the caller's server and database and
    ''' returns Nothing if opening fails. Callers pass the result on without checking it.
    ''' </summary>
    Function Getcnn(ByRef SV As String, ByRef DB As String) As SqlClient.SqlConnection
        Dim sConnStr As String
        ' The password is wrapped in double quotes; the server and database come from
        ' SafeConnPart.
        sConnStr = "packet size=4096;user id=" + m_sRoleUsr + ";pwd=""" + m_sRolePwd + """;persist security info=False;" + SafeConnPart(SV, DB)
        Try
            Dim cn As New SqlClient.SqlConnection(sConnStr)
            cn.Open()
            Getcnn = cn
        Catch
            ' The current time becomes the section name of the error log entry. Because SV is
            ' ByRef, the caller's variable changes too.
            SV = Now
            WritePrivateProfileStringw(SV, "web服务中ConnectDb连接错误", Err.Description, System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "\ErrLog\Err_" + Now.ToString("yyyy-MM-dd") + ".err")
            ' The quoted password is replaced with *** before the connection string is logged.
            Dim sLogStr As String = Replace(sConnStr, ";pwd=""" + m_sRolePwd + """", ";pwd=""***""")
            WritePrivateProfileStringw(SV, "连接字符串", sLogStr, System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "\ErrLog\Err_" + Now.ToString("yyyy-MM-dd") + ".err")
            Getcnn = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the stored procedure SPName with sValue as positional inputs. With sta 0 it returns the
    ''' procedure's result sets. With sta 1 it executes and returns the output parameters as a
    ''' one-row table named "OutPut". Any other sta gives an empty DataSet. It returns Nothing on a
    ''' missing configuration, an unregistered name or an error.
    ''' </summary>
    <WebMethod(enableSession:=True)> _
    Public Function RequestCls(ByVal SV As String, ByVal DB As String, ByVal SPName As String, ByVal sValue() As String, ByVal sta As Int16) As DataSet
        If m_sCurSV = "" Then ReshSer()
        If m_sCurSV = "" Then
            RequestCls = Nothing
            Return RequestCls
        End If

        ' The match is case-sensitive here, while the GetPrN lookup below lower-cases the name.
        Select Case SPName
            Case "getfilecontent"
                'sValue 0Userid 1Pswd 2ID 3TableName 4Sequence 
                Dim UserCon As New WebSerCon
                Dim cls As New Ser.ServerCon

                UserCon.UserId = sValue(0)
                UserCon.UserPsw = sValue(1)
                ' The string values are converted implicitly. Non-numeric text throws here, before
                ' any Try.
                Dim ID As Long = sValue(2)
                Dim TableName As String = sValue(3)
                Dim Sequence As Integer = sValue(4)
                ' Only the files and files_ext tables go to disk, and only when the switch is on
                ' and the catalogue Mode is 80 or less. Every other case falls through to the
                ' stored procedure path below.
                If TableName.ToLower = "files" Or TableName.ToLower = "files_ext" Then
                    UserCon.SvName = SV
                    UserCon.DbName = DB
                    If FileSysSW(UserCon) Then
                        '根据id判断Mode, 如果Mode <= 80 则使用文件系统,否则按照原来的方法读 
                        Dim cat As DataTable = GetCatlog(UserCon, ID)
                        ' Reads Mode from the first catalogue row, so the ID must have a catalogue
                        ' entry.
                        If CInt(cat.Rows(0)("Mode")) <= 80 Then
                            '从文件系统中读取
                            RequestCls = GetFileList_Dir(UserCon, ID, Sequence).DataSet
                            Return RequestCls
                        End If
                    End If
                End If
        End Select

        ' A Hashtable gives Nothing for a missing key, so an unregistered name leaves currPar
        ' empty.
        Dim currPar() As Byte = GetPrN.Item(SPName.ToLower)
        ' Unregistered procedures get default index lists only for 2 values ({0,1}) or 3 values
        ' ({0,1,2}). Any other count returns Nothing on the next check.
        If currPar Is Nothing AndAlso Not sValue Is Nothing Then
            '单参数转换 
            If sValue.Length = 2 Then
                Dim defPar() As Byte = {0, 1}
                currPar = defPar
            End If
            If sValue.Length = 3 Then
                Dim defPar() As Byte = {0, 1, 2}
                currPar = defPar
            End If
        End If
        If currPar Is Nothing Then Return Nothing '未登记的存储过程只带调用者的用户号和密码执行，由过程自行核对
        ' If opening fails this is Nothing, and the command then fails inside the Try below.
        Dim CurrCnn As SqlClient.SqlConnection = Getcnn(SV, DB)
        Dim cmd As New SqlClient.SqlCommand(SPName, CurrCnn)
        Dim parStr() As String, parN As String, newDT As DataTable = Nothing
        Dim i As Int16, Direct As Byte
        ' 300 seconds.
        cmd.CommandTimeout = 300 '超时设置5分钟 
        cmd.CommandType = CommandType.StoredProcedure
        Try
            If Not currPar Is Nothing Then
                For i = 0 To currPar.Length - 1
                    With cmd.Parameters
                        Dim p As SqlClient.SqlParameter
                        ' An entry that ParName resolves to "X-136" gives the name @X and code 136
                        ' (&H88). The low seven bits, 8, are SqlDbType.Int, and the set high bit
                        ' marks an output.
                        parStr = ParName(currPar(i)).Split("-")
                        parN = "@" + parStr(0)
                        Direct = CByte(parStr(1))
                        ' The size is 0 here; only VarChar outputs get a size set below.
                        p = New SqlClient.SqlParameter(parN, Direct And &H7F, 0)
                        ' Each output parameter also becomes a column of newDT, named with its @
                        ' prefix, so its value can be copied back after execution.
                        If (Direct And &H80) Then
                            If newDT Is Nothing Then newDT = New DataTable
                            newDT.Columns.Add(parN)
                            p.Direction = ParameterDirection.Output
                            ' Output parameters of variable length need a nonzero size, so VarChar
                            ' outputs can return up to 100 characters.
                            If p.SqlDbType = SqlDbType.VarChar Then p.Size = 100
                        Else
                            ' Inputs are taken from sValue by the same index i, so an output slot
                            ' still uses up a position in sValue. The literal "*null*" sends
                            ' DBNull.
                            p.Value = IIf(sValue(i) = "*null*", DBNull.Value, sValue(i))
                        End If
                        .Add(p)
                    End With
                Next
            End If
            Dim DS As New DataSet
            ' The adapter opens and closes the command's connection itself if needed; here the
            ' connection is already open from Getcnn.
            If sta = 0 Then
                Dim SDA As New SqlClient.SqlDataAdapter(cmd)
                SDA.Fill(DS)
            ElseIf sta = 1 Then
                cmd.ExecuteNonQuery()
                'OutPut返回 
                If Not newDT Is Nothing Then
                    newDT.TableName = "OutPut"
                    ' A single row receives every output value, read back by parameter name.
                    newDT.Rows.Add(newDT.NewRow)
                    For i = 0 To newDT.Columns.Count - 1
                        parN = newDT.Columns(i).ColumnName
                        newDT.Rows(0).Item(parN) = cmd.Parameters(parN).Value
                    Next
                    DS.Tables.Add(newDT)
                End If
            End If
            RequestCls = DS
        Catch ex As Exception
            ' Logs the failing command under Errlog and returns Nothing.
            WriteErrLog(cmd, System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "Errlog", "远程连接")
            RequestCls = Nothing
        End Try
        ' The command is disposed only when a connection exists, because the colon makes both
        ' statements part of the If.
        If Not CurrCnn Is Nothing Then CurrCnn.Close() : cmd.Dispose()
    End Function
#End Region
    'upDataFile-更新指定文件内容 
    <WebMethod(enableSession:=True)> _
    Public Function upDataFile(ByVal SV As String, ByVal DB As String, _
                ByVal Uid As Integer, _
                ByVal Psw As String, ByVal ID As Integer, _
                ByVal Sequence As Int16, ByVal TableName As String, _
                ByVal Batch As Int16, ByVal Temp As String, _
                ByVal Suffix As String, ByVal buf() As Byte) As Int16
        ' Stores one chunk of a file's content. Suffix is either a plain extension or
        ' "ext|chunk|totalSize" for a chunked upload. On the disk path the result is 1, or the
        ' Batch from upDataFileDir. On the database path it is the chunk number once staged, 32767
        ' after writefile succeeds, and 0 otherwise.
        Dim CurSize As Long
        Dim Fnum As Int16 = 0
        Dim FileExt As String

        Try
            ' For "pdf|1|204800", FileExt is "pdf", Fnum is 1 and CurSize is 204800.
            If Suffix.IndexOf("|") >= 0 Then
                FileExt = Suffix.Split("|")(0)
                Fnum = Suffix.Split("|")(1)
                CurSize = Suffix.Split("|")(2)
                '从磁盘中读取并写文件 
                Dim UserCon As New WebSerCon
                UserCon.SvName = SV
                UserCon.DbName = DB
                UserCon.UserId = Uid
                UserCon.UserPsw = Psw
                ' Chunks always go to the path registered for sequence 0 of the ID, whatever
                ' Sequence is sent.
                If FileSysSW(UserCon) Then
                    '从磁盘中读取 
                    Dim dirtble As DataTable = FilesDirInfo_GetCIDSeq(UserCon, ID, 0)
                    Dim FullName As String = FileSysDir(UserCon) & dirtble.Rows(0)("FileDir")
                    Dim FMode As System.IO.FileMode = System.IO.FileMode.Append
                    ' The first chunk, or a single chunk that holds the whole size, creates or
                    ' truncates the file; later chunks append. For 204800 bytes sent in 65536-byte
                    ' chunks, chunk 1 creates the file and chunks 2 to 4 append.
                    If Fnum = 1 Or CurSize = buf.Length Then FMode = System.IO.FileMode.Create
                    Dim SW As New System.IO.FileStream(FullName, FMode)
                    SW.Write(buf, 0, buf.Length)
                    SW.Close()
                    upDataFile = 1
                    Exit Function
                End If
            Else
                FileExt = Suffix
                Dim UserCon As New WebSerCon
                UserCon.SvName = SV
                UserCon.DbName = DB
                UserCon.UserId = Uid
                UserCon.UserPsw = Psw
                ' For an unchunked upload with the switch on, Mode 80 or less writes to disk. A
                ' higher Mode returns 0 without touching the database.
                If FileSysSW(UserCon) Then
                    '根据id判断Mode, 如果Mode <= 80 则使用文件系统,否则按照原来的方法写 
                    Dim cat As DataTable = GetCatlog(UserCon, ID)
                    If CInt(cat.Rows(0)("Mode")) <= 80 Then
                        upDataFile = upDataFileDir(UserCon, ID, Sequence, TableName, Batch, Temp, FileExt, buf)
                        Exit Function
                    Else
                        '设置 
                        upDataFile = 0
                        Exit Function
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure on these paths records its text and returns the default 0.
            m_sDebugerr = Err.Description
            Exit Function
        End Try

        ' Reached only when the disk switch is off.
        If m_sCurSV = "" Then ReshSer()
        If m_sCurSV = "" Then upDataFile = 0 : Exit Function
        Dim CurrCnn As SqlClient.SqlConnection = Getcnn(SV, DB)
        ' The select supplies the schema and the generated insert for the unchunked branch; the
        ' same command is reused for writefile afterwards.
        Dim sCmd As String = "select * from filetemp"
        Dim CurrCmd As New SqlClient.SqlCommand(sCmd, CurrCnn)
        Try
            If Fnum > 0 Then
                '1、  第一个数据包  第二个数据包 
                '2、  中间的数据包 
                '3、  最后一个数据包  
                If Fnum = 1 Or CurSize = buf.Length Then
                    '如果是第一个数据包插入filetemp表 
                    With New ClassTo_A.Cls_AddFileTemp
                        .Batch = Batch
                        .ID = ID
                        .OperationUid = Uid
                        .Password = Psw
                        .Size = CurSize
                        .Suffix = IIf(FileExt = "", ".", FileExt)
                        .Temp = Temp
                        .AddFileTemp(CurrCnn)
                    End With
                End If

                ' Reopens the connection in case it is not open after AddFileTemp.
                If CurrCnn.State <> ConnectionState.Open Then CurrCnn.Open()
                With New ClassTo_U.Cls_UpdateFileTempContent
                    .Batch = Batch
                    .ID = ID
                    .OperationUid = Uid
                    .Password = Psw
                    .Suffix = IIf(FileExt = "", ".", FileExt)
                    .Temp = Temp
                    .block = buf
                    ' Returns the chunk number on success, so the caller can see which chunk was
                    ' stored; otherwise the result stays 0.
                    If .UpdateFileTempContent(CurrCnn) Then upDataFile = Fnum
                End With
            Else
                ' 如果是第一个数据包插入filetemp表 
                Dim DA As New SqlClient.SqlDataAdapter(CurrCmd)
                Dim CB As New SqlClient.SqlCommandBuilder(DA)
                Dim DT As New DataTable
                Dim Row As DataRow
                DA.FillSchema(DT, SchemaType.Source)
                Row = DT.NewRow
                Row("id") = ID
                Row("uid") = Uid
                Row("size") = buf.Length
                Row("Suffix") = IIf(FileExt = "", ".", FileExt)
                If Batch = 0 Then
                    ' Rnd lies in [0,1), so Int(9999 * Rnd() + 1) gives a batch number from 1 to
                    ' 9999.
                    Randomize()
                    Batch = Int(9999 * Rnd() + 1)
                End If
                Row("Batch") = Batch
                Row("Temp") = Temp
                ' An empty buffer leaves content unset in the inserted row.
                If buf.Length > 0 Then
                    Row("content") = buf
                End If
                DT.Rows.Add(Row)
                DA.Update(DT)
            End If
            ' writefile runs for unchunked uploads, and for a chunk stored with Fnum 32766, which
            ' serves as the last-chunk marker. With Sequence 2, TableName "Files" is sent as
            ' "Files,2".
            If Fnum = 0 Or upDataFile = 32766 Then
                CurrCmd.CommandText = "writefile"
                CurrCmd.CommandType = CommandType.StoredProcedure
                With CurrCmd.Parameters
                    .Add("@OperationUid", SqlDbType.Int).Value = Uid
                    .Add("@Pslwd", SqlDbType.VarChar).Value = Psw
                    .Add("@ID", SqlDbType.Int).Value = ID
                    .Add("@TableName", SqlDbType.VarChar).Value = TableName + IIf(Sequence = 0, "", "," & Sequence)
                    .Add("@Batch", SqlDbType.SmallInt).Value = Batch
                    ' The affected row count is converted to Boolean, so any nonzero count returns
                    ' 32767.
                    If CurrCmd.ExecuteNonQuery Then
                        upDataFile = 32767
                    Else
                        upDataFile = 0
                    End If
                End With
            End If
        Catch ex As Exception
            ' Logs under the previous m_sDebugerr value, then stores the new error text.
            WriteErrLog(CurrCmd, System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "\Errlog", m_sDebugerr)
            m_sDebugerr = Err.Description
        End Try
        If Not CurrCnn Is Nothing Then CurrCnn.Close() : CurrCmd.Dispose()
    End Function

    ''' <summary>
    ''' Returns catalogue rows merged into one DataSet. When CIDS is "no", the IDs come from an XML
    ''' file saved for this user, client address and table; otherwise CIDS is a comma-separated list
    ''' of IDs.
    ''' </summary>
    <WebMethod()> _
    Public Function readFormXML(ByVal SV As String, ByVal DB As String, ByVal UID As Integer, ByVal PSW As String, ByVal TableName As String, ByVal CIDS As String) As DataSet
        If m_sCurSV = "" Then ReshSer()
        If m_sCurSV = "" Then readFormXML = Nothing : Exit Function
        '业务逻辑程序 
        Dim CurrCnn As SqlClient.SqlConnection = Getcnn(SV, DB)
        Dim cls As New ClassTo_G.Cls_GetCatalog
        Dim i As Int16, DS As New DataSet
        With cls
            .OperationUid = UID : .Password = PSW : If .ErrPath = "" Then .ErrPath = System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "Errlog"
            Dim DT As DataTable
            If CIDS = "no" Then
                '读取整个目录树中选中的XML列表,即读取FileTemp表 
                '首先读取XML文件列表 
                Dim XmlDT As DataTable
                Dim TDS As New DataSet
                ' Uses the Templates special folder, or FileTemp under the application root when
                ' that folder is empty.
                Dim XMLPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Templates)
                Dim UserIP As String = System.Web.HttpContext.Current.Request.UserHostAddress.ToString.Replace(".", "_").Replace(":", "_")
                If XMLPath = "" Then XMLPath = System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "FileTemp"
                ' For UID 7, address 10_0_0_5 and table Files, the file read is
                ' "7_10_0_0_5_Files.XML".
                If System.IO.File.Exists(XMLPath + "\\" + UID.ToString + "_" + UserIP + "_" + TableName + ".XML") Then
                    TDS.ReadXml(XMLPath + "\\" + UID.ToString + "_" + UserIP + "_" + TableName + ".XML")
                End If
                If TDS.Tables.Count > 0 Then
                    XmlDT = TDS.Tables(0)
                    Try
                        ' Reads the ID column of the first table. The first failure ends the loop,
                        ' and rows merged before it are kept.
                        For i = 0 To XmlDT.Rows.Count - 1
                            .CID = XmlDT.Rows(i)("ID")
                            DT = .GetCatalog(CurrCnn)
                            DS.Merge(DT)
                        Next
                    Catch ex As Exception
                        WritePrivateProfileStringw(Now, "XML列表获取错误", Err.Description, System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "Errlog\Ser_" + Now.ToShortDateString.Replace("/", "-") + ".err")
                    End Try
                End If
            Else
                ' A non-numeric entry makes CInt throw, which ends the loop; earlier results are
                ' kept.
                Dim cidstr() As String = CIDS.Split(",")
                Try
                    For i = 0 To cidstr.Length - 1
                        .CID = CInt(cidstr(i))
                        DT = .GetCatalog(CurrCnn)
                        DS.Merge(DT)
                    Next
                Catch ex As Exception
                    WritePrivateProfileStringw(Now, "选中项列表获取错误", Err.Description, System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "Errlog\Ser_" + Now.ToShortDateString.Replace("/", "-") + ".err")
                End Try
            End If
            readFormXML = DS
        End With
        If Not CurrCnn Is Nothing Then CurrCnn.Close()
    End Function
    ''' <summary>
    ''' Returns the bytes of a file given by a path relative to the application root. Nothing comes
    ''' back for a path resolving outside the root, a missing or empty file, or any exception.
    ''' </summary>
    <WebMethod()> _
    Public Function GetFile(ByVal filePath As String) As Byte()
        Dim fi As System.IO.FileInfo
        Dim fw As System.IO.FileStream
        Dim file() As Byte = Nothing

        Try
            Dim basePath As String = System.IO.Path.GetFullPath(System.Web.HttpContext.Current.Request.PhysicalApplicationPath)
            ' The trailing separator keeps a root such as C:\app from matching C:\app2\x.
            If Not basePath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString) Then basePath += System.IO.Path.DirectorySeparatorChar
            Dim fullPath As String = System.IO.Path.GetFullPath(basePath + filePath)
            ' GetFullPath removes .. segments before the prefix test, so the check runs on the
            ' final location.
            If Not fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then Exit Try
            fi = New System.IO.FileInfo(fullPath)
            If fi.Exists Then
                fw = fi.OpenRead
                If fw.Length > 0 Then
                    ' The array is sized to the file length and filled with a single Read.
                    ReDim file(fw.Length - 1)
                    fw.Position = 0
                    fw.Read(file, 0, fw.Length)
                End If
                fw.Close()
            End If
        Catch
        End Try
        GetFile = file
    End Function
    ''' <summary>
    ''' Lists the logical drives as rows with Name, Type and Path only when filePath is empty; any
    ''' other value returns an empty table.
    ''' </summary>
    <WebMethod()> _
    Public Function GetDiskFolder(ByVal filePath As String) As DataSet
        Dim Row As DataRow
        Dim DT As New DataTable
        DT.Columns.Add("Name")
        DT.Columns.Add("Type")
        DT.Columns.Add("Path")
        If filePath = "" Then
            Dim i As Int16
            For i = 0 To System.Environment.GetLogicalDrives.Length - 1
                Row = DT.NewRow()
                Row("Name") = System.Environment.GetLogicalDrives()(i)
                ' The literal "Dirve" is the value callers receive in Type.
                Row("Type") = "Dirve"
                Row("Path") = Row("Name")
                DT.Rows.Add(Row)
            Next
        End If
        Dim DS As New DataSet
        DS.Tables.Add(DT)
        GetDiskFolder = DS
    End Function


    '根据UserCon 
    Public Structure WebSerCon
        ''' <summary>
        ''' Carries the server, database and caller credentials through the file helpers. Each
        ''' helper opens its own connection from them.
        ''' </summary>
        Dim SvName As String
        Dim DbName As String
        Dim UserId As Integer
        Dim UserPsw As String
    End Structure

#Region "文件系统存储方式--写文件或修改文件"
    ''' <summary>
    ''' Looks up the path record for ID and Sequence. If one exists, it overwrites that file and
    ''' issues an Update when the Suffix property differs from the supplied one. Otherwise it adds a
    ''' record with a new dated path and writes the file only if Add returns a table. It returns
    ''' Batch unchanged.
    ''' </summary>
    Function upDataFileDir(ByVal UserCon As WebSerCon, ByVal ID As Integer, ByVal Sequence As Short, ByVal TableName As String, ByVal Batch As Short, ByVal Temp As String, ByVal Suffix As String, ByVal buf() As Byte) As Short
        Dim cls As New Ser.ServerCon
        Dim conn As SqlClient.SqlConnection = cls.GetSqlConn(UserCon.SvName, UserCon.DbName)

        Dim F As New ClassTo_F.Cls_FilesDirInfo
        Try
        With F
            .Operation = "GetCIDSeq"
            .CID = ID
            .DID = 0
            .Sequence = Sequence
            .OperationUid = UserCon.UserId
            .Password = UserCon.UserPsw
            .FileDir = ""
            .Suffix = ""
            .ErrPath = ""
            ' FilesDirInfo is called with Operation "GetCIDSeq", the same lookup
            ' FilesDirInfo_GetCIDSeq performs.
            Dim DT As DataTable = .FilesDirInfo(conn)
            If DT.Rows.Count > 0 Then
                '如果存在 
                writeFileSer(FileSysDir(UserCon) + DT.Rows(0)("Filedir").ToString, buf)
                If .Suffix <> Suffix Then
                    .Suffix = Suffix
                    .Operation = "Update"
                    .FilesDirInfo(conn)
                End If
            Else
                '添加到文件系统 
                .Operation = "Add" : .FileDir = GetNewFileDir(ID, Sequence) : .Suffix = Suffix
                If .FilesDirInfo(conn) Is Nothing Then
                Else
                    '写文件系统 
                    writeFileSer(FileSysDir(UserCon) + .FileDir, buf)
                End If
            End If
        End With
        Finally
            ' The Finally closes the connection even when a write or lookup throws.
            conn.Close()
        End Try
        upDataFileDir = Batch
    End Function

    '文件系统读写开关 
    Function FileSysSW(ByVal UserCon As WebSerCon) As Boolean
        ' The value is cached in Application state under FileSysSW_SERVER_DB in upper case. A miss
        ' reads the system parameter from the database and stores it. Only "on" or "true", in any
        ' case, turn the switch on, and an empty stored value is queried again on every call.
        FileSysSW = False
        Dim sW As String = GetParameters("FileSysSW_" + UserCon.SvName.ToUpper + "_" + UserCon.DbName.ToUpper)
        If sW = String.Empty Then
            sW = GetSysPara(UserCon, "FileSysSW")
            System.Web.HttpContext.Current.Application("FileSysSW_" + UserCon.SvName.ToUpper + "_" + UserCon.DbName.ToUpper) = sW
        End If
        If sW.ToLower = "on" Or sW.ToLower = "true" Then FileSysSW = True
    End Function

    '文件系统目录 
    Function FileSysDir(ByVal UserCon As WebSerCon) As String
        ' Cached like FileSysSW. The returned root is joined directly to FileDir values, which
        ' begin with a separator.
        Dim sW As String = GetParameters("FileSysDir_" + UserCon.SvName.ToUpper + "_" + UserCon.DbName.ToUpper)
        If sW = String.Empty Then
            sW = GetSysPara(UserCon, "FileSysDir")
            System.Web.HttpContext.Current.Application("FileSysDir_" + UserCon.SvName.ToUpper + "_" + UserCon.DbName.ToUpper) = sW
        End If
        Return sW
    End Function

    '在web.config中取参数 
    Protected Function GetParameters(ByVal ParameterName As String) As String
        ' A missing Application item gives an empty string, which the callers treat as "not
        ' cached".
        If System.Web.HttpContext.Current.Application.Item(ParameterName) Is Nothing Then
            Return String.Empty
        Else
            Return System.Web.HttpContext.Current.Application.Item(ParameterName)
        End If
    End Function

    '服务端函数--根据系统参数名称灵活读取系统参数 
    Function GetSysPara(ByVal UserCon As WebSerCon, ByVal SysPara As String) As String
        ' Reads the named system parameter using the caller's user id and password, then closes
        ' the connection.
        Dim cls As New Ser.ServerCon
        Dim conn As SqlClient.SqlConnection = cls.GetSqlConn(UserCon.SvName, UserCon.DbName)
        Dim G As New ClassTo_G.Cls_GetSysPara
        With G
            .OperationUid = UserCon.UserId
            .Password = UserCon.UserPsw
            .sysPara = SysPara
            Dim sW As String = .GetSysPara(conn)
            conn.Close()
            Return sW
        End With
    End Function

    Function writeFileSer(ByVal FullName As String, ByVal Buf() As Byte) As Boolean
        ' Creates any missing folders. FileMode.Create truncates an existing file, so content is
        ' always replaced whole.
        Dim fi As New IO.FileInfo(FullName)
        If Not fi.Directory.Exists Then fi.Directory.Create()
        Dim fs As System.IO.FileStream = fi.Open(IO.FileMode.Create, IO.FileAccess.ReadWrite)
        Try
            fs.Position = 0
            fs.Write(Buf, 0, Buf.Length)
            fs.Flush()
        Finally
            fs.Close()
        End Try
        writeFileSer = True
    End Function


    ''' <summary>
    ''' Builds "\year\month\day\stamp_CID_Seq", with an unpadded month and day and a stamp that uses
    ''' the 12-hour hh. For CID 42 and Seq 1 it ends in "_42_1".
    ''' </summary>
    Function GetNewFileDir(ByVal CID As Long, ByVal Seq As Short) As String
        'FileDir字段 
        GetNewFileDir = "\" & Now.Year & "\" & Now.Month & "\" & Now.Day & "\" & _
                        Now.ToString("yyyyMMddhhmmss") & "_" & CID & "_" & Seq
    End Function

    ''' <summary>
    ''' Fetches the content rows from Files when Seq is 0, otherwise from Files_Ext. It adds a
    ''' Content byte column if missing. For the row at position i it loads the file registered for
    ''' sequence Seq + i, if that file exists, so Seq 2 with three rows reads sequences 2, 3 and 4.
    ''' </summary>
    Function GetFileList_Dir(ByVal UserCon As WebSerCon, ByVal Id As Long, ByVal Seq As Integer) As DataTable
        Dim cls As New Ser.ServerCon
        Dim conn As SqlClient.SqlConnection = cls.GetSqlConn(UserCon.SvName, UserCon.DbName)
        Dim G As New ClassTo_G.Cls_GetFileContent
        With G
            .CID = Id : .ID = Seq
            .OperationUid = UserCon.UserId : .Password = UserCon.UserPsw
            .TableName = IIf(.ID = 0, "Files", "Files_Ext")
            Dim DT As DataTable = .GetFileContent(conn)
            conn.Close()
            If Not DT.Columns.Contains("Content") Then DT.Columns.Add("Content", Type.GetType("System.Byte[]"))
            Dim Row As DataRow
            For Each Row In DT.Rows
                '按照 ID和ID_Ext表从文件系统中读取 
                Dim dir As DataTable = FilesDirInfo_GetCIDSeq(UserCon, Id, Seq + DT.Rows.IndexOf(Row))
                If dir.Rows.Count > 0 Then
                    If System.IO.File.Exists(FileSysDir(UserCon) & dir.Rows(0)("FileDir")) Then
                        Dim fw As New System.IO.FileStream(FileSysDir(UserCon) & dir.Rows(0)("FileDir"), System.IO.FileMode.Open, System.IO.FileAccess.Read)
                        ' A zero-length file gives bounds of -1, which makes an empty array.
                        Dim bufT(fw.Length - 1) As Byte
                        fw.Read(bufT, 0, fw.Length)
                        fw.Close()
                        Row("Content") = bufT
                    End If
                End If
            Next
            GetFileList_Dir = DT
        End With
    End Function
    ''' <summary>
    ''' Returns the path record for one CID and sequence, with DID 0. Callers read FileDir from its
    ''' first row.
    ''' </summary>
    Function FilesDirInfo_GetCIDSeq(ByVal UserCon As WebSerCon, ByVal CId As Long, ByVal Seq As Integer) As DataTable
        Dim F As New ClassTo_F.Cls_FilesDirInfo
        Dim cls As New Ser.ServerCon
        Dim conn As SqlClient.SqlConnection = cls.GetSqlConn(UserCon.SvName, UserCon.DbName)
        With F
            .CID = CId : .DID = 0 : .ErrPath = String.Empty : .Suffix = String.Empty
            .FileDir = String.Empty : .Operation = "GetCIDSeq"
            .OperationUid = UserCon.UserId : .Password = UserCon.UserPsw
            .Sequence = Seq
            Dim DT As DataTable = .FilesDirInfo(conn)
            conn.Close()
            FilesDirInfo_GetCIDSeq = DT
        End With
    End Function
    ''' <summary>
    ''' Registers a new path record using forward slashes and the same stamp pattern as
    ''' GetNewFileDir, and returns the table FilesDirInfo gives back.
    ''' </summary>
    Function FilesDirInfo_Add(ByVal UserCon As WebSerCon, ByVal CId As Long, ByVal Seq As Integer, ByVal Suffix As String) As DataTable
        Dim F As New ClassTo_F.Cls_FilesDirInfo
        Dim cls As New Ser.ServerCon
        Dim conn As SqlClient.SqlConnection = cls.GetSqlConn(UserCon.SvName, UserCon.DbName)
        With F
            .CID = CId : .DID = 0 : .ErrPath = String.Empty : .Suffix = Suffix
            .FileDir = "/" + Now.Year.ToString + "/" + Now.Month.ToString + "/" + Now.Day.ToString + "/" + Now.ToString("yyyyMMddhhmmss") + "_" + CId.ToString + "_" + Seq.ToString
            .Operation = "Add"
            .OperationUid = UserCon.UserId : .Password = UserCon.UserPsw
            .Sequence = Seq
            Dim DT As DataTable = .FilesDirInfo(conn)
            conn.Close()
            FilesDirInfo_Add = DT
        End With
    End Function
    ''' <summary>
    ''' Returns the catalogue row for CID. RequestCls and upDataFile read its Mode to choose disk
    ''' storage.
    ''' </summary>
    Function GetCatlog(ByVal UserCon As WebSerCon, ByVal Cid As Long) As DataTable
        Dim cls As New Ser.ServerCon
        Dim conn As SqlClient.SqlConnection = cls.GetSqlConn(UserCon.SvName, UserCon.DbName)
        Dim G As New ClassTo_G.Cls_GetCatalog
        With G
            .CID = Cid
            .ErrPath = String.Empty
            .OperationUid = UserCon.UserId
            .Password = UserCon.UserPsw

            Dim DT As DataTable = .GetCatalog(conn)
            conn.Close()
            GetCatlog = DT
        End With
    End Function
#End Region


End Class
