' Shared helpers for a web application that keeps documents in SQL Server. The module holds Win32
' declarations for shell icons and INI files, SQL adapter builders, storage of document content,
' registry and tree-node helpers, HTTP downloads, and a family of stored-procedure command
' classes. INI writes double as the error log: entries go to ErrLog\Err_<date>.err under the
' application path, with a timestamp as the section. rsToBin asks isFsDirOff whether content goes
' to a file (writeFileSer, under the root from GetFileSysSw) or into the filetemp table through an
' adapter from ConnectToTable. ClsAcNex, ClsAcNew and ClsAcNec build commands in layers: each
' cmmStar adds leading parameters, and each cmmEnd shifts the caller's parameter indices past
' them.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.EventArgs
Imports Microsoft.Win32
Imports ClTo_C  '连接数据库
Imports ClTo_G  '获取信息
Imports ClTo_F  '收集
Imports ClTo_R  '获取信息
Imports ClTo_W
Imports ClTo_U
Imports System.IO
Imports System.Web
Imports System.Web.SessionState
Imports System.Threading
Imports System.Drawing
Imports System.Runtime.InteropServices

Public Module ClToMod
    'WinApi,文件系统部分
#Region "WinApi,文件系统部分" '文件系统部分 
    ''' <summary>
    ''' Win32 entry points bound to their ANSI ("A") forms, so VB strings are marshalled as ANSI and
    ''' handles travel as 32-bit Integer as declared. Of these, the module itself calls
    ''' SHGetFileInfo, GetPrivateProfileString and WritePrivateProfileStringw.
    ''' </summary>
    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Public Declare Function FindWindowEx Lib "user32.dll" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    Public Declare Function IsWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Long
    Public Declare Function WinHelp Lib "user32" Alias "WinHelpA" (ByVal hwnd As IntPtr, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Long
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Sub ReleaseCapture Lib "User32" Alias "ReleaseCapture" ()
    Public Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As Integer
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Bound to the ANSI WritePrivateProfileStringA despite the trailing w in its name. The ErrLog
    ''' files in this module are written through it. The section is a timestamp, the key names the
    ''' failing function or field, and the value is the message, so each log file reads as an INI
    ''' file.
    ''' </summary>
    Public Declare Function WritePrivateProfileStringw Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Converts the shell icon from GetIcon to a Bitmap; the same Pattern and Icon_Size rules
    ''' apply.
    ''' </summary>
    Public Function GetImg(ByRef Pattern As String, Optional ByRef Icon_Size As Byte = 0) As System.Drawing.Image
        Return GetIcon(Pattern, Icon_Size).ToBitmap()
    End Function
    ''' <summary>
    ''' Asks the shell for the icon it would show for Pattern. Flags 256 (SHGFI_ICON) plus 16
    ''' (SHGFI_USEFILEATTRIBUTES), with attribute 128 (FILE_ATTRIBUTE_NORMAL), make the lookup go by
    ''' name or extension, so a pattern such as "*.txt" need not exist. Icon_Size is added to the
    ''' flags: 0 keeps the large icon and 1 asks for the small one.
    ''' </summary>
    Public Function GetIcon(ByRef Pattern As String, Optional ByRef Icon_Size As Byte = 0) As System.Drawing.Icon
        Dim pIcon As IntPtr
        Dim pMyFile As New SHFILEINFO
        SHGetFileInfo(Pattern, 128, pMyFile, Len(pMyFile), 256 + Icon_Size + 16)
        ' hIcon is declared as a 32-bit Integer in SHFILEINFO, so it is widened into an IntPtr
        ' here before Icon.FromHandle wraps it.
        pIcon = New IntPtr(pMyFile.hIcon)
        GetIcon = System.Drawing.Icon.FromHandle(pIcon)
    End Function
#End Region
#Region "读写INI格式文件" '读写INI格式文件
    ''' <summary>
    ''' Reads one key from an INI file. A buffer of 255 spaces is handed to the API, which writes
    ''' into it and returns the number of characters copied. Substring cuts the buffer to that
    ''' count. A missing key therefore yields sDefault, and a value longer than the buffer comes
    ''' back cut short.
    ''' </summary>
    Public Function sGetINI(sINIFile As String, sSection As String, skey As String, sDefault As String) As String
        sGetINI = New [String](" "c, 255)
        Dim intLen As Int32 = GetPrivateProfileString(sSection, skey, sDefault, sGetINI, 255, sINIFile)
        sGetINI = sGetINI.Substring(0, intLen)
    End Function
    ''' <summary>
    ''' CR and LF become spaces before writing because an INI value must stay on one line, so a
    ''' multi-line value is read back by sGetINI as a single line.
    ''' </summary>
    Public Sub WriteIni(sINIFile As String, ByRef sSection As String, ByRef skey As String, ByRef sValue As String)
        Dim strTemp As String
        strTemp = sValue.Replace(Chr(13), " ").Replace(Chr(10), " ")
        WritePrivateProfileStringw(sSection, skey, strTemp, sINIFile)
    End Sub
#End Region
    '数据库操作部分
#Region "数据库操作部分" '数据库操作部分 
    ''' <summary>
    ''' Runs SELECT * on TableName and returns the filled table. For "filetemp" the query is limited
    ''' to id=0, which brings back the column layout and only rows with id 0 instead of the whole
    ''' table. The command timeout is 300 seconds. The two overloads differ only in argument order
    ''' and in returning the filled table or the unfilled adapter.
    ''' </summary>
    Public Function ConnectToTable(ByVal TableName As String, ByVal cn_Quatatix As SqlConnection) As DataTable
        Dim sTable As String, da As SqlDataAdapter, scb As SqlCommandBuilder, LaTable As DataTable
        If TableName = "filetemp" Then
            sTable = "select * from filetemp where id=0"
        Else
            sTable = "select * from " & TableName
        End If
        da = New SqlDataAdapter(sTable, cn_Quatatix)
        da.SelectCommand.CommandTimeout = 300
        ' Creating the builder attaches it to da, so an Update through that adapter can generate
        ' INSERT, UPDATE and DELETE statements from the SELECT.
        scb = New SqlCommandBuilder(da)
        LaTable = New DataTable
        da.Fill(LaTable)
        ConnectToTable = LaTable
    End Function
    ''' <summary>
    ''' Same query rules as the overload above, but the adapter is returned unfilled. The caller
    ''' then fills a table, adds rows and calls Update; rsToBin does this with "filetemp".
    ''' </summary>
    Public Function ConnectToTable(ByVal cn_Quatatix As SqlConnection, ByVal TableName As String) As SqlDataAdapter
        Dim da As SqlDataAdapter
        Dim STable As String
        Dim scb As SqlCommandBuilder
        If TableName = "filetemp" Then
            STable = "select * from filetemp where id=0"
        Else
            STable = "select * from " & TableName
        End If
        da = New SqlDataAdapter(STable, cn_Quatatix)
        da.SelectCommand.CommandTimeout = 300
        ' The builder is what lets the caller's Update produce the INSERT for new rows. Without
        ' it, Update fails as soon as the table holds an added row.
        scb = New SqlCommandBuilder(da)
        Return da
    End Function
#End Region
    '文件处理部分
#Region "文件处理部分" '文件处理部分 
    'writeFileSer写的文件保存到文件夹
    Public Function writeFileSer(ByVal fullName As String, ByVal Buf() As Byte) As Integer
        ' Writes Buf to fullName, creating any missing folders first. FileMode.Create replaces an
        ' existing file, so the file ends up holding exactly Buf. Returns the number of bytes
        ' written, or -1 after logging the error and path. isFsDirOff treats only a result above 0
        ' as success, so an empty Buf counts as no write.
        Try
            Dim Fileinfo As New FileInfo(fullName)
            If (Not Fileinfo.Directory.Exists()) Then
                Fileinfo.Directory.Create()
            End If
            Dim fs As FileStream = Fileinfo.Open(System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
            fs.Position = 0
            fs.Write(Buf, 0, Buf.Length)
            fs.Flush()
            fs.Close()
            Return (Buf.Length)
        Catch ex As Exception
            ' The log file name is the short date with "/" replaced by "-" so that it is a valid
            ' file name. Building it needs a current HTTP request for PhysicalApplicationPath.
            WritePrivateProfileStringw(Now.ToString, "函数writeFileSer错误", _
                Err.Description + Chr(13) + Chr(10) + fullName + Chr(13) + Chr(10), _
                System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "\ErrLog\Err_" + Now.ToShortDateString.Replace("/", "-") + ".err")
            Return (-1)
        End Try
    End Function

    ''' <summary>
    ''' Builds a relative path \year\month\day\&lt;timestamp&gt;_CID_Seq for a new stored file. The
    ''' folder parts are not zero-padded, and "hh" is the 12-hour hour. A file added at 3 PM for CID
    ''' 42, Seq 0 therefore gets a name of the form yyyyMMdd03mmss_42_0.
    ''' </summary>
    Public Function GetNewFileDir(ByVal CID As Long, ByVal Seq As Short) As String
        Return "\" & Now.Year & "\" & Now.Month & "\" & Now.Day & "\" & Now.ToString("yyyyMMddhhmmss") & "_" & CID & "_" & Seq
    End Function
    ''' <summary>
    ''' Returns the root folder for stored files with a trailing backslash. The value is cached in
    ''' Application state under a key built from the upper-cased server and database names, so each
    ''' database has its own root. An empty setting falls back to the built-in default path and is
    ''' not cached, so the setting is read again on the next call.
    ''' </summary>
    Public Function GetFileSysSw(ByVal cnQuatatix As SqlConnection) As String
        Dim strSN As String = "FileSysDir_" & cnQuatatix.DataSource.ToUpper() & "_" & cnQuatatix.Database.ToUpper()
        '获取KEY判断是否为空
        Dim FsPath As String
        If (HttpContext.Current.Application(strSN) Is Nothing) Then
            Dim clsGetSysPara As Cls_GetSysPara = New Cls_GetSysPara
            clsGetSysPara.SysPara = "FileSysDir"
            FsPath = clsGetSysPara.GetSysPara(cnQuatatix)
            If (FsPath = "") Then
                FsPath = "D:\mireMexFileDate"
            Else
                HttpContext.Current.Application(strSN) = FsPath
            End If
        Else
            FsPath = CType(HttpContext.Current.Application(strSN), String)
        End If
        Return FsPath & "\"
    End Function

    ''' <summary>
    ''' Decides whether the content for CID/Seq is stored as a file. False means the file-system
    ''' switch is on and this method handled the content; errors in that step are only logged. True
    ''' means the caller stores the content in the database. That happens when the catalog Mode is
    ''' above 80, the switch is not "ON", or an error occurs before the switch is checked. Buf is
    ''' ByRef: when it is Nothing and iFile has data, the stream is read into it.
    ''' </summary>
    Public Function isFsDirOff(ByVal cnQuatatix As SqlConnection, ByVal CID As Long, _
                               ByVal Seq As Short, ByVal Suffix As String, ByVal iFile As Stream, ByRef Buf() As Byte) As Boolean
        Try

            Dim clsGetCatalog As New Cls_GetCatalog
            clsGetCatalog.CID = CID
            Dim dt As DataTable = clsGetCatalog.GetCatalog(cnQuatatix)

            If (dt IsNot Nothing) Then

                If (dt.Rows.Count > 0) Then
                    ' Mode is compared as a number. A catalog row with Mode 90, for example, skips
                    ' the file system and its content goes to the database.
                    If (dt.Rows(0)("Mode") > 80) Then Return (True)
                End If
            End If

            ' The switch is cached per server and database, as the root is in GetFileSysSw, but
            ' here an empty result is cached too. Only "ON", in any letter case, turns file
            ' storage on.
            Dim strSN As String = "FileSysSW_" & cnQuatatix.DataSource.ToUpper() & "_" & cnQuatatix.Database.ToUpper()
            If (HttpContext.Current.Application(strSN) Is Nothing) Then
                Dim clsGetSysPara As New Cls_GetSysPara
                clsGetSysPara.SysPara = "FileSysSW"
                HttpContext.Current.Application(strSN) = clsGetSysPara.GetSysPara(cnQuatatix)
            End If
            If (HttpContext.Current.Application(strSN).ToString.ToUpper = "ON") Then
                Try
                    Dim clsFilesDirInfo As New Cls_FilesDirInfo
                    Dim dt1 As DataTable
                    clsFilesDirInfo.Operation = "GetCIDSeq"
                    clsFilesDirInfo.CID = CID
                    clsFilesDirInfo.Sequence = Seq
                    ' GetCIDSeq looks up a file record for this CID and sequence. Whether rows
                    ' come back decides between rewriting that record's file and adding a new
                    ' record.
                    dt1 = clsFilesDirInfo.FilesDirInfo(cnQuatatix)

                    If (dt1 IsNot Nothing) Then
                        Dim iStart As Integer = -1
                        If (Buf Is Nothing) Then
                            If (iFile.Length > 0) Then
                                ' Buf is sized to the stream length, and the stream is rewound
                                ' first because the caller may already have read it. An empty
                                ' stream leaves Buf as Nothing.
                                ReDim Buf(iFile.Length - 1)
                                iFile.Position = 0
                                iFile.Read(Buf, 0, iFile.Length)
                            End If
                        End If
                        If (dt1.Rows.Count > 0) Then
                            ' An existing record keeps its file path, so the new content
                            ' overwrites the old file. The record itself is updated only when the
                            ' suffix has changed.
                            iStart = writeFileSer(GetFileSysSw(cnQuatatix) & clsFilesDirInfo.FileDir, Buf)
                            If (clsFilesDirInfo.Suffix <> Suffix) Then
                                clsFilesDirInfo.Suffix = Suffix
                                clsFilesDirInfo.Operation = "Update"
                                clsFilesDirInfo.FilesDirInfo(cnQuatatix)
                            End If
                        Else
                            ' New record: it gets DID 0 and a fresh relative path from
                            ' GetNewFileDir. The file is written only when the Add call returns a
                            ' result, so a failed Add leaves nothing on disk.
                            clsFilesDirInfo.Operation = "Add"
                            clsFilesDirInfo.DID = 0
                            clsFilesDirInfo.Sequence = Seq
                            clsFilesDirInfo.FileDir = GetNewFileDir(CID, Seq)
                            clsFilesDirInfo.Suffix = Suffix
                            If (clsFilesDirInfo.FilesDirInfo(cnQuatatix) IsNot Nothing) Then
                                iStart = writeFileSer(GetFileSysSw(cnQuatatix) & clsFilesDirInfo.FileDir, Buf)
                            End If
                        End If
                        ' iStart holds the byte count from writeFileSer, so a size is stored only
                        ' after a successful, non-empty write. Sequence 0 sets the Size field of
                        ' the main record through Cls_ReFieldValue. Other sequences set Size and
                        ' the date through Cls_UpdateFile_Ext.
                        If (iStart > 0) Then
                            If (Seq = 0) Then
                                Dim clsReFieldValue As New Cls_ReFieldValue
                                clsReFieldValue.ID = CID
                                clsReFieldValue.FieldName = "Size"
                                clsReFieldValue.FieldValue = iStart.ToString
                                clsReFieldValue.ReFieldValue(cnQuatatix)
                            Else
                                Dim clsUpdateFile_Ext As Cls_UpdateFile_Ext = New Cls_UpdateFile_Ext
                                clsUpdateFile_Ext.CID = CID
                                clsUpdateFile_Ext.UpdateField = "Size"
                                clsUpdateFile_Ext.FileDate = Now
                                clsUpdateFile_Ext.Size = iStart
                                clsUpdateFile_Ext.UpdateFile_Ext(cnQuatatix)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    WritePrivateProfileStringw(Now.ToString, "函数isFsDirOff错误", _
                    Err.Description + Chr(13) + Chr(10), _
                    System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "\ErrLog\Err_" + Now.ToShortDateString.Replace("/", "-") + ".err")
                End Try
                ' False tells rsToBin to skip the database copy.
                Return (False)
            Else
                Return (True)
            End If
        Catch ex As Exception
            ' Outside a request (the SMS scheduler's threads) there is no Application state and no
            ' log folder: the content goes to the database.
            If System.Web.HttpContext.Current Is Nothing Then Return (True)
            WritePrivateProfileStringw(Now.ToString, "函数isFsDirOff错误", _
            Err.Description + Chr(13) + Chr(10), _
            System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "\ErrLog\Err_" + Now.ToShortDateString.Replace("/", "-") + ".err")
        End Try
        ' Reached after a logged error in the outer block, so the caller falls back to database
        ' storage.
        Return (True)
    End Function

    Public Function rsToBin(ByVal iFile As Stream, ByVal iID As Long, ByVal iUid As Integer, _
    ByVal Suffix As String, ByVal fileTable As String, ByVal cn_Quatatix As SqlConnection, _
    Optional ByVal Temp As String = "", Optional ByVal Sequence As Short = 0) As Integer
        ' isFsDirOff (which may write the content to disk) runs only when fileTable starts with
        ' "file". The database path below runs for other tables, or when isFsDirOff returns True.
        ' Otherwise nothing is written here and the function returns 0.
        If ((fileTable.ToLower.IndexOf("file") <> 0) OrElse isFsDirOff(cn_Quatatix, iID, Sequence, Suffix, iFile, Nothing)) Then
            Dim Buf() As Byte, rstemp As DataRow = Nothing
            Dim c As New Cls_WriteFile
            Dim Da As SqlDataAdapter, LaTable As New DataTable
            Try
                ' Randomize reseeds from the clock, and Int(9999 * Rnd() + 1) below gives a Batch
                ' from 1 to 9999. For Rnd() = 0.5 the result is Int(5000.5) = 5000.
                Randomize()
                ' The "filetemp" adapter selects only id=0 rows and carries a command builder.
                ' Filling LaTable therefore supplies the columns for NewRow, and Update inserts
                ' the added row.
                Da = ConnectToTable(cn_Quatatix, "filetemp")
                Da.Fill(LaTable)
                rstemp = LaTable.NewRow
                rstemp.Item("id") = iID
                rstemp.Item("uid") = iUid
                rstemp.Item("size") = iFile.Length
                ' An empty suffix is stored as ".", so the Suffix column does not receive an empty
                ' string from here.
                rstemp.Item("Suffix") = IIf(Suffix = "", ".", Suffix)
                rstemp.Item("Batch") = CInt(Int(9999 * Rnd() + 1))
                rstemp.Item("Temp") = Temp

                ' For an empty stream, content is left unset (DBNull) while size is still written
                ' as 0.
                If (iFile.Length > 0) Then
                    ReDim Buf(iFile.Length - 1)
                    iFile.Position = 0
                    iFile.Read(Buf, 0, iFile.Length)
                    rstemp.Item("content") = Buf
                End If
                LaTable.Rows.Add(rstemp)
                ' The row is inserted before Cls_WriteFile is called with the same CID and Batch.
                ' The stream is closed only after both calls succeed.
                Da.Update(LaTable)
                c.Sequence = Sequence
                c.CID = iID
                c.TableName = fileTable
                c.Batch = CInt(rstemp.Item("Batch"))
                c.WriteFile(cn_Quatatix)
                iFile.Close()
            Catch
                ' No dialog in a request (server code): the error goes to the site's ErrLog.
                If System.Web.HttpContext.Current Is Nothing Then MsgBox(Err.Description) Else DebugErr("函数rsToBin错误")
                Return 0
            End Try
            ' Returns the random Batch of the inserted row; 0 means an error was caught above.
            Return (rstemp.Item("Batch"))
        End If
    End Function

    ''' <summary>
    ''' Same as the first stream overload, except that the caller supplies Batch instead of a random
    ''' one. It returns that Batch, or 0 after a caught error.
    ''' </summary>
    Public Function rsToBin(ByVal iFile As Stream, ByVal iID As Long, ByVal iUid As Integer, _
    ByVal Suffix As String, ByVal fileTable As String, ByVal cn_Quatatix As SqlConnection, _
    ByVal Batch As Integer, Optional ByVal Temp As String = "", Optional ByVal Sequence As Short = 0) As Integer
        If ((fileTable.ToLower.IndexOf("file") <> 0) OrElse isFsDirOff(cn_Quatatix, iID, Sequence, Suffix, iFile, Nothing)) Then
            Dim Buf() As Byte
            Dim c As New Cls_WriteFile

            Dim Da As SqlDataAdapter, LaTable As New DataTable, rstemp As DataRow
            Try
                Da = ConnectToTable(cn_Quatatix, "filetemp")
                Da.Fill(LaTable)

                rstemp = LaTable.NewRow
                rstemp.Item("id") = iID
                rstemp.Item("uid") = iUid
                rstemp.Item("size") = iFile.Length
                rstemp.Item("Suffix") = IIf(Suffix = "", ".", Suffix)
                rstemp.Item("Batch") = Batch
                rstemp.Item("Temp") = Temp
                If (iFile.Length > 0) Then
                    ReDim Buf(iFile.Length - 1)
                    iFile.Position = 0
                    iFile.Read(Buf, 0, iFile.Length)
                    rstemp.Item("content") = Buf
                End If
                LaTable.Rows.Add(rstemp)

                Da.Update(LaTable)
                c.Sequence = Sequence
                c.CID = iID
                c.TableName = fileTable
                c.Batch = Batch
                c.WriteFile(cn_Quatatix)
                iFile.Close()
            Catch
                ' No dialog in a request (server code): the error goes to the site's ErrLog.
                If System.Web.HttpContext.Current Is Nothing Then MsgBox(Err.Description) Else DebugErr("函数rsToBin错误")
                Return 0
            End Try
            Return (Batch)
        End If
    End Function

    ''' <summary>
    ''' Byte-array form: the buffer goes straight to isFsDirOff (with no stream) and into the
    ''' content column. Unlike the stream overloads there is no Try here, so database errors reach
    ''' the caller instead of being logged. An empty array stores size 0 with no content.
    ''' </summary>
    Public Function rsToBin(ByRef Buf() As Byte, ByVal iID As Long, ByVal iUid As Integer, _
    ByVal Suffix As String, ByVal fileTable As String, ByVal cn_Quatatix As SqlConnection, _
    Optional ByVal Temp As String = "", Optional ByVal Sequence As Short = 0) As Integer
        If ((fileTable.ToLower.IndexOf("file") <> 0) OrElse isFsDirOff(cn_Quatatix, iID, Sequence, Suffix, Nothing, Buf)) Then
            Dim c As New Cls_WriteFile
            Dim Da As SqlDataAdapter, LaTable As New DataTable
            Dim rstemp As DataRow
            Randomize()
            Da = ConnectToTable(cn_Quatatix, "filetemp")
            Da.Fill(LaTable)
            rstemp = LaTable.NewRow
            rstemp.Item("id") = iID
            rstemp.Item("uid") = iUid
            rstemp.Item("size") = Buf.Length
            rstemp.Item("Suffix") = IIf(Suffix = "", ".", Suffix)
            rstemp.Item("Batch") = CInt(Int(9999 * Rnd() + 1))
            rstemp.Item("Temp") = Temp
            If (Buf.Length > 0) Then
                rstemp.Item("content") = Buf
            End If
            LaTable.Rows.Add(rstemp)
            Da.Update(LaTable)
            c.Sequence = Sequence
            c.CID = iID
            c.TableName = fileTable
            c.Batch = CInt(rstemp.Item("Batch"))
            c.WriteFile(cn_Quatatix)
            Return (rstemp.Item("Batch"))
        End If
    End Function

    ''' <summary>
    ''' Byte-array form with a caller-supplied batch. Otherwise it works like the overload above and
    ''' returns batch after the insert and the WriteFile call.
    ''' </summary>
    Public Function rsToBin(ByRef Buf() As Byte, ByVal iID As Long, ByVal iUid As Integer, _
    ByVal Suffix As String, ByVal fileTable As String, ByVal cn_Quatatix As SqlConnection, ByVal batch As Integer, _
    Optional ByVal Temp As String = "", Optional ByVal Sequence As Short = 0) As Integer
        If ((fileTable.ToLower.IndexOf("file") <> 0) OrElse isFsDirOff(cn_Quatatix, iID, Sequence, Suffix, Nothing, Buf)) Then
            Dim c As New Cls_WriteFile

            Dim Da As SqlDataAdapter, LaTable As New DataTable
            Dim rstemp As DataRow
            Da = ConnectToTable(cn_Quatatix, "filetemp")
            Da.Fill(LaTable)
            rstemp = LaTable.NewRow
            rstemp.Item("id") = iID
            rstemp.Item("uid") = iUid
            rstemp.Item("size") = Buf.Length
            rstemp.Item("Suffix") = IIf(Suffix = "", ".", Suffix)
            rstemp.Item("Batch") = batch
            rstemp.Item("Temp") = Temp
            If (Buf.Length > 0) Then
                rstemp.Item("content") = Buf
            End If
            LaTable.Rows.Add(rstemp)
            Da.Update(LaTable)
            c.Sequence = Sequence
            c.CID = iID
            c.TableName = fileTable
            c.Batch = batch
            c.WriteFile(cn_Quatatix)
            Return (batch)
        End If
    End Function
#End Region
#Region "导出数据菜单栏"
    ''' <summary>
    ''' Builds a file-type pattern from a registry binary value. For arrays longer than 144 bytes it
    ''' takes the six bytes at offsets 144, 146, and so on up to 154, drops zero bytes and joins the
    ''' rest as characters. If those bytes are "a", "b", "c" and three zeros, the result is "(.abc)"
    ''' &amp; LF &amp; "*.abc" &amp; LF. Other values return Nothing, which VB compares as equal to
    ''' "".
    ''' </summary>
    Public Function RegValueTorun(ByVal obj As Object) As String
        If (obj.GetType().ToString() = "System.Byte[]") Then
            Dim tResult As Byte()
            tResult = obj
            Dim i As Byte
            Dim iEndValue As Byte
            If (tResult.Length > 144) Then
                For i = 0 To 5
                    iEndValue = 144 + i * 2
                    If (tResult(iEndValue) <> 0) Then
                        RegValueTorun = RegValueTorun & Chr(tResult(iEndValue))
                    End If
                Next
                RegValueTorun = "(." & RegValueTorun & ")" + Chr(10) + "*." & RegValueTorun & Chr(10)
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills result with one slot per value name under the ShellNew key, in the order GetValueNames
    ''' returns them; each filled slot is the name followed by RegValueTorun's pattern. i advances
    ''' for every value, so slots without a pattern stay Nothing and positions still match the value
    ''' list. Any exception, such as a missing key, is written to the console.
    ''' </summary>
    Public Sub RegResult(ByRef result As String())
        Dim i As Integer
        Try
            Dim RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Explorer\\Discardable\\PostSetup\\ShellNew", False)
            Dim Strings As String() = RegKey.GetValueNames()
            ReDim result(RegKey.ValueCount - 1)
            i = 0
            For Each sItem As String In Strings
                Dim tr As Object = RegKey.GetValue(sItem)
                If (RegValueTorun(tr) <> "") Then
                    result(i) = sItem & RegValueTorun(tr)
                End If
                i = i + 1
            Next
        Catch exception As Exception
            Console.WriteLine("Exception: " & exception.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one row built from DaRow to LaTable. Rows.Add fills columns by position, so each
    ''' Case lists its values in the column order that table name expects; changing a table's
    ''' columns means changing its list here. sTemp1 is the third value except for "DanFolder",
    ''' where ArchiveNO comes third and sTemp1 fifth. sTemp2 is used only by "HaveCategory". Table
    ''' names not listed, other than "WuBing", add no row.
    ''' </summary>
    Sub SaveToNode(ByRef DaRow As DataRow, ByRef LaTable As DataTable, ByRef iNodeIcon As Byte, ByRef sTemp1 As String, Optional ByRef sTemp2 As String = "")
        With DaRow
            Select Case LaTable.TableName
                Case "OnlyFile"
                    LaTable.Rows.Add(.Item("ID"), iNodeIcon, sTemp1, .Item("category_no"), .Item("filedate"), .Item("author"), .Item("tag"), .Item("mj"), .Item("emergency"), .Item("GeogID"), .Item("QZH"), .Item("ArchiveNO"), .Item("Tier_Sequence"), .Item("Pages"), .Item("Quantity"), .Item("FileNO"), .Item("COwner"), .Item("GDBH"), .Item("Suffix"), .Item("Kind"), .Item("Mode"), .Item("Rela"), .Item("State"))
                Case "HaveCategory"
                    LaTable.Rows.Add(.Item("ID"), iNodeIcon, sTemp1, sTemp2, .Item("tag"), .Item("mj"), .Item("Author"), .Item("FileDate"), .Item("QZH"), .Item("ArchiveNO"), .Item("GeogID"), .Item("COwner"), .Item("Suffix"), .Item("Tier_Sequence"), .Item("Kind"), .Item("Mode"), .Item("Rela"), .Item("State"))
                Case "DanFile"
                    LaTable.Rows.Add(.Item("ID"), iNodeIcon, sTemp1, .Item("category_no"), .Item("filedate"), .Item("author"), .Item("tag"), .Item("mj"), .Item("emergency"), .Item("GeogID"), .Item("QZH"), .Item("ArchiveNO"), .Item("Tier_Sequence"), .Item("Pages"), .Item("Quantity"), .Item("FileNO"), .Item("COwner"), .Item("GDBH"), .Item("Suffix"), .Item("Kind"), .Item("Mode"), .Item("Rela"), .Item("State"))
                Case "DanFolder"
                    LaTable.Rows.Add(.Item("ID"), iNodeIcon, .Item("ArchiveNO"), .Item("category_no"), sTemp1, .Item("filedate"), .Item("author"), .Item("tag"), .Item("mj"), .Item("emergency"), .Item("GeogID"), .Item("QZH"), .Item("Tier_Sequence"), .Item("Pages"), .Item("Quantity"), .Item("FileNO"), .Item("COwner"), .Item("GDBH"), .Item("Suffix"), .Item("Kind"), .Item("Mode"), .Item("Rela"), .Item("State"))
                Case "RenYuang"
                    LaTable.Rows.Add(.Item("ID"), iNodeIcon, sTemp1, .Item("category_no"), .Item("emergency"), .Item("filedate"), .Item("Tag"), .Item("Author"), .Item("ztc"), .Item("flh"), .Item("Suffix"), .Item("Tier_Sequence"), .Item("Kind"), .Item("Mode"), .Item("Rela"), .Item("State"))
                Case "DangWei"
                    LaTable.Rows.Add(.Item("ID"), iNodeIcon, sTemp1, .Item("category_no"), .Item("ztc"), .Item("flh"), .Item("Author"), .Item("geogid"), .Item("Suffix"), .Item("Tier_Sequence"), .Item("Kind"), .Item("Mode"), .Item("Rela"), .Item("State"))
                Case "ZhiChang"
                    LaTable.Rows.Add(.Item("ID"), iNodeIcon, sTemp1, .Item("category_no"), .Item("tag"), .Item("ztc"), .Item("emergency"), .Item("Quantity"), .Item("Author"), .Item("flh"), .Item("Suffix"), .Item("Tier_Sequence"), .Item("Kind"), .Item("Mode"), .Item("Rela"), .Item("State"))
                Case Else
                    ' "WuBing" takes the same values in the same order as "ZhiChang".
                    If (LaTable.TableName = "WuBing") Then
                        LaTable.Rows.Add(.Item("ID"), iNodeIcon, sTemp1, .Item("category_no"), .Item("tag"), .Item("ztc"), .Item("emergency"), .Item("Quantity"), .Item("Author"), .Item("flh"), .Item("Suffix"), .Item("Tier_Sequence"), .Item("Kind"), .Item("Mode"), .Item("Rela"), .Item("State"))
                    End If
            End Select
        End With
    End Sub
#End Region
    ' 返回目录类型
    Function SetNodeIcon(ByVal Suffix As String, ByRef iNodeIcon As Byte, ByRef iIconSelect As Byte, Optional ByVal Mode As Object = 1, Optional ByRef iTag As String = "") As String
        './设置分类树结构图标 iIconSelect=iNodeIcon+1
        'TrueType 15613 ABC箭头 vbwebding 0 无 1 大的单信封 2 开着的大的单信封 3 折上角纸 4 开着的大的单信封和折上角信纸 5 Email
        Select Case Suffix
            ' Maps a node's Suffix to its tree icon indices and returns its type label.
            ' iIconSelect is the selected-state icon, set either equal to iNodeIcon or one above
            ' it. "#AllNet", "#Server", "#Db" and "#Mail" return Nothing as the label. Any other
            ' suffix is classed by iTag, where "1" to "4" give icons 21 to 24; those paths leave
            ' iIconSelect as the caller passed it.
            Case "#AllNet"
                iNodeIcon = 0
                iIconSelect = iNodeIcon
            Case "#Server"
                iNodeIcon = 1
                iIconSelect = iNodeIcon
            Case "#Db"
                iNodeIcon = 2
                iIconSelect = iNodeIcon
            Case "#RecycleBin"
                iNodeIcon = 3
                iIconSelect = 4
                iTag = "recycle"
                SetNodeIcon = "系统"
                '-- Tpls
            Case "#Tpls"
                iNodeIcon = 5
                iIconSelect = 5
                iTag = "tpls"
                SetNodeIcon = "模板"
            Case "#OrgCategory"
                ' Mode 50 gives icons 6/7 and tag "mode50". Any other Mode gives 9/10 and tag
                ' "orcate", and only the label tells Mode 60 apart from the rest. IIf evaluates
                ' both branches every time.
                iNodeIcon = IIf(Mode = 50, 6, 9)
                iIconSelect = IIf(Mode = 50, 7, 10)
                iTag = IIf(Mode = 50, "mode50", "orcate")
                SetNodeIcon = IIf(Mode = 50, "档案大类", IIf(Mode = 60, "邮局", "大类"))
            Case "#Mail"
                iNodeIcon = 8
                iIconSelect = iNodeIcon
            Case "#Category"
                iNodeIcon = 11
                iIconSelect = 12
                SetNodeIcon = "类"
            Case "#Folder"
                iNodeIcon = 13
                iIconSelect = 14
                SetNodeIcon = "文件夹"
            Case "#Archive"
                iNodeIcon = 15
                iIconSelect = 16
                SetNodeIcon = "档案"
            Case "#OtherFieldTpls"
                iNodeIcon = 17
                iIconSelect = iNodeIcon
                SetNodeIcon = "附加属性模板"
            Case "#FileTpls"
                iNodeIcon = 18
                iIconSelect = iNodeIcon
                SetNodeIcon = "文件模板"
            Case "#CategoryTpls"
                iNodeIcon = 19
                iIconSelect = iNodeIcon
                SetNodeIcon = "分类模板"
            Case "#RptTpls"
                iNodeIcon = 20
                iIconSelect = iNodeIcon
                SetNodeIcon = "报表模板"

                '-- Others
            Case "#OTHERFIELDTEMPLATE"
                iNodeIcon = 25
                iIconSelect = iNodeIcon
                SetNodeIcon = "附加属性模板"
            Case Else
                Select Case iTag
                    Case "1"
                        iNodeIcon = 21
                        SetNodeIcon = "人员"
                    Case "2"
                        iNodeIcon = 22
                        SetNodeIcon = "单位"
                    Case "3"
                        iNodeIcon = 23
                        SetNodeIcon = "资产"
                    Case "4"
                        iNodeIcon = 24
                        SetNodeIcon = "物品"
                    Case Else
                        iNodeIcon = 0
                        SetNodeIcon = "文件"
                End Select
        End Select
    End Function

#Region "删除文件目录"

    ''' <summary>
    ''' Deletes the whole folder that holds iFileInfo, with all its files and subfolders, not just
    ''' the file. The file's attributes are first reset to Normal so that a read-only flag on that
    ''' file does not block the delete.
    ''' </summary>
    Public Sub DelFile(ByVal iFileInfo As FileInfo)
        Dim DirName As String
        '取消只读属性
        iFileInfo.Attributes = FileAttributes.Normal
        DirName = iFileInfo.DirectoryName
        System.IO.Directory.Delete(DirName, True)
    End Sub
#End Region


    ''' <summary>
    ''' Lists the database names on ServerName. It connects to the server's master database through
    ''' Cls_ConnectDb and reads sysdatabases. With fal True the names keep their stored case; with
    ''' False they are upper-cased. IIf computes both forms for every row.
    ''' </summary>
    Function GetServerS(ByVal ServerName As String, Optional ByVal fal As Boolean = True) As String()
        Dim clsbase As New Cls_ConnectDb
        Dim CnS As SqlClient.SqlConnection, i As Int16
        Dim Da As SqlClient.SqlDataAdapter, LaTable As New DataTable
        clsbase.ServerName = ServerName
        clsbase.DatabaseName = "master"
        CnS = clsbase.Connect(Nothing)
        Da = New SqlClient.SqlDataAdapter("select name from sysdatabases", CnS)
        Da.Fill(LaTable)
        Dim my(LaTable.Rows.Count - 1) As String
        For i = 0 To LaTable.Rows.Count - 1
            my(i) = IIf(fal, LaTable.Rows(i).Item(0).ToString, LaTable.Rows(i).Item(0).ToString.ToUpper)
        Next i
        CnS.Dispose()
        Return my
    End Function
    ''' <summary>
    ''' Case-insensitive existence test: the listed names and DB are both upper-cased before
    ''' Array.IndexOf, so "archive" matches "ARCHIVE".
    ''' </summary>
    Function isHasDb(ByVal SV As String, ByVal DB As String) As Boolean
        Return Array.IndexOf(Of String)(GetServerS(SV, False), DB.ToUpper) > -1
    End Function
#Region "图片转换为光标"

    ''' <summary>
    ''' Scales Img to a T×T bitmap (32×32 by default) and wraps its HICON. The aspect ratio is not
    ''' kept, so a 64×32 image becomes 32×32.
    ''' </summary>
    Public Function ImageToIcon(ByVal Img As Image, Optional ByVal T As Byte = 32) As Icon
        Dim MyBmp As New System.Drawing.Bitmap(Img, T, T)
        Return System.Drawing.Icon.FromHandle(MyBmp.GetHicon)
    End Function
#End Region
    ''' <summary>
    ''' Writes ErrName = ErrValue, by default the current Err.Description, under a timestamp section
    ''' in ErrLog\ErrDebug_&lt;date&gt;.err below the application's physical path. The folder is
    ''' created if needed. A current HTTP request is required. Returns False.
    ''' </summary>
    Public Function DebugErr(Optional ByVal ErrName As String = "错误", Optional ByVal ErrValue As String = "") As Boolean
        Dim sErrFile As String, FilePath As String
        If ErrValue = "" Then ErrValue = Err.Description
        FilePath = System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "\ErrLog"
        If Not Directory.Exists(FilePath) Then
            Directory.CreateDirectory(FilePath)
        End If
        sErrFile = FilePath & "\ErrDebug_" & Now.ToShortDateString.Replace("/", "-") & ".err"
        ' FilePath is reused to hold Now as a string, which becomes the INI section name.
        FilePath = Now
        WritePrivateProfileStringw(FilePath, ErrName, ErrValue, sErrFile)
        Return (False)
    End Function


    '文件读取
#Region "文件读取"

    ''' <summary>
    ''' Streams _fullPath to the client as a download at roughly _speed bytes per second, starting
    ''' from an offset given in a Range header. Data goes out in 10,240-byte packets with a pause
    ''' after each, and the loop stops early if the client disconnects. Returns False if the file
    ''' cannot be opened or sending fails, and True otherwise, including after a disconnect.
    ''' </summary>
    Function ResponseFile(ByVal _Request As System.Web.HttpRequest, ByVal _Response As System.Web.HttpResponse, ByVal _fileName As String, ByVal _fullPath As String, ByVal _speed As Long) As Boolean
        Try
            Dim myFile As New FileStream(_fullPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim br As New BinaryReader(myFile)
            Try
                _Response.AddHeader("Accept-Ranges", "bytes")
                _Response.Buffer = False
                Dim fileLength As Long = myFile.Length
                Dim startBytes As Long = 0

                Dim pack As Integer = 10240
                ' 10K bytes
                Dim sleep As Integer = CInt(Math.Floor(CDbl(1000 * pack) / _speed) + 1)
                If Not _Request.Headers("Range") Is Nothing Then
                    _Response.StatusCode = 206
                    ' A header "bytes=500-" splits on "=" and "-" into "bytes", "500" and "", so
                    ' startBytes is 500. Only the start is used; any end value is ignored.
                    Dim range As String() = _Request.Headers("Range").Split(New Char() {"="c, "-"c})
                    startBytes = Convert.ToInt64(range(1))
                End If
                ' Content-Length is the remaining length, for example 25,000 − 500 = 24,500 bytes.
                ' Content-Range is added only when the start is not 0.
                _Response.AddHeader("Content-Length", (fileLength - startBytes).ToString())
                If startBytes <> 0 Then
                    _Response.AddHeader("Content-Range", String.Format(" bytes {0}-{1}/{2}", startBytes, fileLength - 1, fileLength))
                End If
                _Response.AddHeader("Connection", "Keep-Alive")
                _Response.ContentType = "application/octet-stream"
                ' The file name is URL-encoded as UTF-8 so that non-ASCII names survive in the
                ' header.
                _Response.AddHeader("Content-Disposition", "attachment;filename=" & HttpUtility.UrlEncode(_fileName, System.Text.Encoding.UTF8))
                br.BaseStream.Seek(startBytes, SeekOrigin.Begin)
                ' The packet count is floor(remaining / 10240) + 1, so 24,500 bytes gives 2 + 1 =
                ' 3 reads of 10,240, 10,240 and 4,020 bytes. When the remaining length is an exact
                ' multiple of the packet size, the last ReadBytes returns an empty array.
                Dim maxCount As Integer = CInt(Math.Floor(CDbl((fileLength - startBytes)) / pack) + 1)
                For i As Integer = 0 To maxCount - 1
                    If _Response.IsClientConnected Then
                        _Response.BinaryWrite(br.ReadBytes(pack))
                        Thread.Sleep(sleep)
                    Else
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Return False
            Finally
                br.Close()
                myFile.Close()
            End Try
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
#End Region

    '数据对象处理
    Public Function GetWorkerRequest() As System.Web.HttpWorkerRequest
        ' Gets the HttpWorkerRequest behind the current request through HttpContext's
        ' IServiceProvider. ToNothing uses it for the application's physical path.
        Dim olderContext As System.IServiceProvider
        olderContext = System.Web.HttpContext.Current
        Return DirectCast(olderContext.GetService(GetType(System.Web.HttpWorkerRequest)), System.Web.HttpWorkerRequest)
    End Function
    ''' <summary>
    ''' Base of the stored-procedure classes. A derived method calls cmmStar to create cmmdata, adds
    ''' its parameters, then runs it with one cmmEnd overload. S and E give the parameter indices
    ''' whose Nothing values become DBNull first, and each subclass shifts them past its own leading
    ''' parameters. On failure, ToNothing logs the command, the message is kept in
    ''' Session("m_sErr"), and the result variable is not reassigned.
    ''' </summary>
    Public Class ClsAcNex
#Region "私有变量和处理"
        ''' <summary>
        ''' The command under construction, shared by cmmStar (which creates it), the derived
        ''' classes (which add parameters) and cmmEnd (which runs it). Each cmmStar call replaces
        ''' it, so an instance builds one command at a time.
        ''' </summary>
        Protected cmmdata As SqlClient.SqlCommand

#End Region

#Region "公有部件过程"

        ''' <summary>
        ''' Error path for cmmEnd. Under one timestamp section in the day's ErrLog file it writes
        ''' the page URL, server, database, each parameter's name and value (DBNull as
        ''' &lt;Null&gt;), and the procedure name with Err.Description. It then disposes the
        ''' adapter, command and table. Errors while logging are swallowed, so the disposal still
        ''' runs.
        ''' </summary>
        Private Sub ToNothing(ByVal cmmdata As System.Data.SqlClient.SqlCommand,
                              ByVal objDA As System.Data.SqlClient.SqlDataAdapter,
                               Optional ByVal daTable As DataTable = Nothing)
            Dim tmp As SByte
            Dim strSNm, sErrLogPath As String, sLogValue As String
            Dim Dtime As String
            Try
                Dtime = Now()
                sErrLogPath = ClToMod.GetWorkerRequest.GetAppPathTranslated + "\ErrLog"
                If Not (Directory.Exists(sErrLogPath)) Then
                    Directory.CreateDirectory(sErrLogPath)
                End If

                sErrLogPath = sErrLogPath & "\Err_" & Now.ToShortDateString.Replace("/", "-") & ".err"
                strSNm = "发生错误的页面"
                sLogValue = System.Web.HttpContext.Current.Request.RawUrl
                ClToMod.WritePrivateProfileStringw(Dtime, strSNm, sLogValue, sErrLogPath)
                If Not cmmdata.Connection Is Nothing Then
                    strSNm = "服务器"
                    sLogValue = cmmdata.Connection.DataSource
                    ClToMod.WritePrivateProfileStringw(Dtime, strSNm, sLogValue, sErrLogPath)
                    strSNm = "数据库"
                    sLogValue = cmmdata.Connection.Database
                    ClToMod.WritePrivateProfileStringw(Dtime, strSNm, sLogValue, sErrLogPath)
                End If
                For tmp = 0 To cmmdata.Parameters.Count - 1
                    If IsDBNull(cmmdata.Parameters(tmp).Value) Then
                        With cmmdata.Parameters(tmp)
                            strSNm = .ParameterName
                            sLogValue = "<Null>"
                            ClToMod.WritePrivateProfileStringw(Dtime, strSNm, sLogValue, sErrLogPath)
                            .ParameterName = strSNm
                        End With
                    Else
                        ' The @Pslwd parameter that ClsAcNew.cmmStar adds is left out of the log,
                        ' so its value is not written to the file.
                        If Not (cmmdata.Parameters(tmp).ParameterName = "@Pslwd") Then
                            With cmmdata.Parameters(tmp)
                                strSNm = .ParameterName
                                sLogValue = cmmdata.Parameters(tmp).Value
                                ClToMod.WritePrivateProfileStringw(Dtime, strSNm, sLogValue, sErrLogPath)
                                .ParameterName = strSNm
                            End With
                        End If
                    End If
                Next
                ' The procedure name is left out of this key when it is "GetSS".
                strSNm = "存储过程" & IIf(cmmdata.CommandText = "GetSS", "", cmmdata.CommandText) & "错误"
                sLogValue = Err.Description + Chr(13) + Chr(10)
                ClToMod.WritePrivateProfileStringw(Dtime, strSNm, sLogValue, sErrLogPath)
                ' ProErrDes reads this value back.
                System.Web.HttpContext.Current.Session("m_sErr") = Err.Description
            Catch
            End Try
            If Not objDA Is Nothing Then objDA.Dispose()
            If Not cmmdata Is Nothing Then cmmdata.Dispose()
            If Not daTable Is Nothing Then daTable.Dispose()
        End Sub
#End Region

#Region "ProErrDes 只读属性"
        ''' <summary>
        ''' Returns the last command error that ToNothing stored in this session, or Nothing when
        ''' none has been stored.
        ''' </summary>
        Public ReadOnly Property ProErrDes() As String
            Get
                If Not IsDBNull(HttpContext.Current.Session("m_sErr")) Then
                    ProErrDes = HttpContext.Current.Session("m_sErr")
                End If
            End Get

        End Property
#End Region

#Region "获取连接参数值"
        ''' <summary>
        ''' Creates cmmdata as a stored-procedure call named SName on cnndata with a 300-second
        ''' timeout. Derived cmmStar versions call this first, then append their own leading
        ''' parameters.
        ''' </summary>
        Protected Sub cmmStar(ByRef cnndata As SqlConnection, ByRef SName As String)
            cmmdata = New SqlCommand(SName, cnndata)
            cmmdata.CommandTimeout = 300
            cmmdata.CommandType = CommandType.StoredProcedure
        End Sub

        ''' <summary>
        ''' Replaces Nothing parameter values with DBNull for indices S through E, so that unset
        ''' parameters are sent as SQL NULL. With the defaults S = 1 and E = 0 the loop runs zero
        ''' times, and the Byte indices limit the range to 0 to 255.
        ''' </summary>
        Private Sub cmmMod(ByVal S As Byte, ByVal E As Byte)
            Dim tmp As Byte
            For tmp = S To E
                If cmmdata.Parameters(tmp).Value Is Nothing Then cmmdata.Parameters(tmp).Value = System.DBNull.Value
            Next
        End Sub

        ''' <summary>
        ''' Fills a new DataSet with every result set of the procedure and hands it back only on
        ''' success. SqlDataAdapter.Fill opens and closes the connection itself when it finds it
        ''' closed.
        ''' </summary>
        Protected Sub cmmEnd(ByRef dbVal As DataSet, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            Dim SDS As New DataSet, DataA As SqlDataAdapter
            Try
                cmmMod(S, E)
                DataA = New SqlDataAdapter(cmmdata)
                DataA.Fill(SDS)
                dbVal = SDS
            Catch
                ToNothing(cmmdata, DataA)
                If Not DataA Is Nothing Then DataA.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Returns one result table. Tn 999 selects the last result set; with three result sets it
        ''' picks index 2. On failure, ToNothing also disposes the table passed in as dbVal.
        ''' </summary>
        Protected Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0, Optional ByVal Tn As Int16 = 999)
            Dim SDS As New DataSet, DataA As SqlDataAdapter
            Try
                cmmMod(S, E)
                DataA = New SqlDataAdapter(cmmdata)
                DataA.Fill(SDS)
                If Tn = 999 Then Tn = SDS.Tables.Count - 1
                dbVal = SDS.Tables(Tn)
            Catch
                ToNothing(cmmdata, DataA, dbVal)
            End Try
        End Sub
        ''' <summary>
        ''' Runs the procedure with ExecuteNonQuery and returns the affected-row count. Unlike Fill,
        ''' this needs cnndata to be open already; otherwise the call fails and is logged.
        ''' </summary>
        Protected Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            Try
                cmmMod(S, E)
                dbVal = cmmdata.ExecuteNonQuery()
            Catch
                ToNothing(cmmdata, Nothing)
            End Try
        End Sub
        ''' <summary>
        ''' Only applies the DBNull conversion; the procedure is not executed and dbVal is left
        ''' untouched.
        ''' </summary>
        Protected Sub cmmEnd(ByRef dbVal As System.Text.StringBuilder, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            Try
                cmmMod(S, E)
            Catch
                ToNothing(cmmdata, Nothing)
            End Try
        End Sub
#End Region
    End Class
    Public Class ClsAcNew       '(处理用户信息) 
        Inherits ClsAcNex
        ''' <summary>
        ''' Nothing until set; while it is Nothing, the Password getter falls back to the session
        ''' value.
        ''' </summary>
        Protected m_sPassword As String
        Private m_iOperationUid As Integer
        Public Property OperationUid() As Integer
            Get
                ' A value set on this object (the guest's, ASClass.DbConn) is used, as outside a request
                ' with a session (a thread of its own, a desktop program); the session's user stays his.
                If HttpContext.Current Is Nothing OrElse HttpContext.Current.Session Is Nothing OrElse m_iOperationUid <> 0 Then Return m_iOperationUid
                ' Session "m_iUId" supplies the operator when nothing was set on the object; a
                ' missing session value gives 0.
                OperationUid = IIf(HttpContext.Current.Session("m_iUId") Is Nothing, 0, HttpContext.Current.Session("m_iUId"))
            End Get
            Set(ByVal Value As Integer)
                m_iOperationUid = Value
            End Set
        End Property

        Public Property Password() As String
            Get
                ' An explicit value, even "", is returned as it stands, as it is outside a
                ' request. Otherwise the session's "m_sPwd" is used, or "" when it is missing.
                If HttpContext.Current Is Nothing OrElse HttpContext.Current.Session Is Nothing OrElse m_sPassword IsNot Nothing Then Return m_sPassword
                Password = IIf(HttpContext.Current.Session("m_sPwd") Is Nothing, "", HttpContext.Current.Session("m_sPwd"))
            End Get
            Set(ByVal Value As String)
                m_sPassword = Value
            End Set
        End Property

#Region "获取连接参数值"
        Protected Shadows Sub cmmStar(ByRef cnndata As SqlConnection, ByRef SName As String)
            MyBase.cmmStar(cnndata, SName)
            cmmdata.Parameters.Add("@OperationUid", SqlDbType.Int).Value = OperationUid
            ' VB compares Nothing as equal to "", so both an unset and an empty m_sPassword go
            ' through the Password property here. That property reads the session only when the
            ' field is Nothing.
            If m_sPassword = "" Then '这个else没有意义但是如果没有企业版本中会出现操作员口令错误
                cmmdata.Parameters.Add("@Pslwd", SqlDbType.VarChar).Value = Password
            Else
                cmmdata.Parameters.Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
            End If
        End Sub

        Protected Overloads Sub cmmEnd(ByRef dbVal As DataSet, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 2, E + 2)
        End Sub

        ''' <summary>
        ''' Passing four arguments selects ClsAcNex's DataTable form directly, with Tn fixed at 999
        ''' so that the last result set is returned.
        ''' </summary>
        Protected Overloads Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            cmmEnd(dbVal, S + 2, E + 2, 999)
        End Sub
        Protected Overloads Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 2, E + 2)
        End Sub
#End Region
    End Class

    Public Class ClsAcNec '(处理目录)    
        Inherits ClsAcNew

        Protected m_iCID As Long
#Region "CID 属性处理"
        Public Property CID() As Long
            Get
                CID = m_iCID
            End Get

            Set(ByVal Value As Long)
                m_iCID = Value
            End Set

        End Property
#End Region

#Region "获取连接参数值"
        Protected Shadows Sub cmmStar(ByRef cnndata As SqlConnection, ByRef SName As String)
            MyBase.cmmStar(cnndata, SName)
            cmmdata.Parameters.Add("@CID", SqlDbType.BigInt).Value = m_iCID
        End Sub

        Protected Shadows Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0, Optional ByVal Tn As Int16 = 999)
            ' The four-argument form is ClsAcNex's, past ClsAcNew's shift of 2, so the two user
            ' parameters are counted here with @CID: the caller's indices move by 3 in total.
            MyBase.cmmEnd(dbVal, S + 3, E + 3, Tn)
        End Sub
        Protected Shadows Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 1, E + 1)
        End Sub

#End Region

    End Class

    ''' <summary>The label mode of Cls_ProName.GetTName (153's column headers): EachOther, its default 0.</summary>
    Public Enum ProName_FType
        EachOther
    End Enum

    ''' <summary>
    ''' Keeps a per-instance map from lower-cased field names to display labels. reshName fills it
    ''' for a record kind, optionally laying labels from Fcn/Dcn over it, and GetTName reads from
    ''' it. Passing Nothing to GetTName clears the map and returns Nothing.
    ''' </summary>
    Public Class Cls_ProName '属性名替换 
        Private HsPName As New Hashtable
        ''' <summary>
        ''' Lookup uses the lower-cased name. A name not in the map comes back unchanged in its
        ''' original case, so "Extra" returns "Extra".
        ''' </summary>
        Public Function GetTName(ByVal FieldName As String, Optional ByVal Notnbsp As Int16 = 0) As String
            If FieldName Is Nothing Then
                HsPName.Clear()
            ElseIf HsPName.ContainsKey(FieldName.ToLower) Then
                ' Mode 0 is for HTML output, where spaces become &nbsp;. Mode 1 returns the label
                ' as stored and mode 2 strips the spaces. Any other value returns "".
                Select Case Notnbsp
                    Case 0
                        GetTName = HsPName.Item(FieldName.ToLower).Replace(" ", "&nbsp;")
                    Case 1
                        GetTName = HsPName.Item(FieldName.ToLower)
                    Case 2
                        GetTName = HsPName.Item(FieldName.ToLower).Replace(" ", "")
                    Case Else
                        GetTName = ""
                End Select
            Else
                GetTName = FieldName
            End If
        End Function
        ''' <summary>
        ''' Parallel arrays of extra field names (Fcn) and their labels (Dcn). reshName writes them
        ''' over the map after the standard labels.
        ''' </summary>
        Private sFcn() As String, sDcn() As String
        Public Property Fcn() As String()
            Get
                Fcn = sFcn
            End Get
            Set(ByVal value As String())
                sFcn = value
            End Set
        End Property

        Public Property Dcn() As String()
            Get
                Dcn = sDcn
            End Get
            Set(ByVal value As String())
                sDcn = value
            End Set
        End Property

        ''' <summary>
        ''' Indices 0 to 4 hold the field names for each Kind, and index Kind + 5 holds the default
        ''' labels for those fields in the same order. Each pair has equal length (23, 10, 9, 11 and
        ''' 15 entries), and reshName indexes the label list by field position.
        ''' </summary>
        Public Shared ReadOnly strWich() As String = _
        {"Subject,Author,FileDate,Tag,Emergency,Mj,GeogID,BGQX,Pages,Quantity,QZH,ArchiveNo,Tier_Sequence,ZTC,FLH,Description,Rela,State,FileNo,GDBH,Category_No,StartDate,EndDate", _
        "Subject,Emergency,FileDate,Tag,Mj,Author,ZTC,GeogID,FLH,Description", _
        "Subject,ZTC,FLH,Author,FileDate,GeogID,Mj,Description,Tag", _
        "Subject,Tag,ZTC,Emergency,Quantity,Author,FLH,FileDate,GeogID,Mj,Description", _
        "Subject,Tag,ZTC,Emergency,QNum,Quantity,Pages,QMax,QMin,Author,FLH,FileDate,GeogID,Mj,Description", _
        "主题,责任者,日期,编号,缓急程度,密级,存放地点,保管期限,页数,数量,全宗号,类目/档号,顺序,主题词,分类号,备注,对应类别,状态,顺序号,归档号,标识,起始日期,终止日期", _
        "姓名,姓别,出生日期,身份证,密级,工作单位,职务,单位地址,移动电话,备注", _
        "单位名称,单位地址,联系电话,电子邮箱,成立日期,网址,密级,备注,编号", _
        "资产名称,编号,型号规格,单位,数量,生产厂家,联系电话,购买日期,存放地点,密级,备注", _
        "物品名称,编号,型号规格,单位,存货数量,累计进货,累计出货,报警最高,报警最低,生产厂家,联系电话,生产日期,存放地点,密级,备注"}
        ''' <summary>
        ''' Loads labels for record kind Kind (0 to 4) into the map. With ParaVal below 2 it asks
        ''' Cls_GetProp for a comma list for CID; the list is used only if it has at least two
        ''' entries per field. Field i then takes the entry at position i × 2: Kind 2, with 9
        ''' fields, needs 18 entries and reads positions 0, 2, up to 16. Otherwise the defaults from
        ''' strWich(Kind + 5) apply. Returns True only when the fetched list was used.
        ''' </summary>
        Public Function reshName(ByVal Kind As Short, ByVal CID As Integer, ByVal cnndata As SqlConnection, Optional ByVal ParaVal As Int16 = 0) As Boolean
            Dim sval, sAttrS() As String, sValS() As String

            Dim clsGetProp As New Cls_GetProp
            Dim i As Int16
            sAttrS = strWich(Kind).Split(",")
            If ParaVal < 2 Then
                clsGetProp.CID = CID
                clsGetProp.Para = ParaVal
                sval = clsGetProp.GetProp(cnndata)
            End If
            If sval <> "" Then
                sValS = sval.Split(",")
                If sAttrS.Length * 2 > sValS.Length Then sval = ""
            End If
            ' "spath" always gets its label, whichever source the other labels come from.
            HsPName("spath") = "分类路径"
            If sval <> "" Then
                For i = 0 To sAttrS.Length - 1
                    HsPName(sAttrS(i).ToLower) = sValS(i * 2)
                Next
            Else
                sValS = strWich(Kind + 5).Split(",")
                For i = 0 To sAttrS.Length - 1
                    HsPName(sAttrS(i).ToLower) = sValS(i)
                Next
            End If

            If Not sFcn Is Nothing Then
                ' Overrides apply only when Fcn and Dcn have the same nonzero length. They are
                ' written last, so they replace any standard label for the same field.
                If sFcn.Length > 0 And sFcn.Length = sDcn.Length Then
                    For i = 0 To sFcn.Length - 1
                        HsPName(sFcn(i).ToLower) = sDcn(i)
                    Next

                End If

            End If

            Return sval <> ""

        End Function
    End Class

    ''' <summary>
    ''' Layout passed to SHGetFileInfoA. The two strings are fixed-length inline buffers of 260 and
    ''' 80 characters, as the ANSI structure expects, and Len(pMyFile) in GetIcon gives the size
    ''' passed as cbFileInfo.
    ''' </summary>
    Public Structure SHFILEINFO
        Public hIcon As Integer
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260), VBFixedString(260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80), VBFixedString(80)> Public szTypeName As String
    End Structure

End Module
