' Wraps Win32 calls for windows and INI files, and runs SQL Server stored procedures through a
' small class chain that keeps one SqlCommand per object. A subclass calls cmmStar with a
' procedure name, and each level of the chain appends its fixed leading parameters: the
' credentials in ClsAcNew, then @CID in ClsAcNec. The subclass then adds its own parameters and
' calls cmmEnd, which shifts the caller's index range past those leading parameters, turns Nothing
' values in it into DBNull, and either fills a DataTable or runs a non-query. Failures are
' swallowed: ToNothing logs the command to a daily INI file and disposes the objects. Two Shared
' fields, the credential-sharing flag and tDelay, hold process-wide state that every instance
' reads.
Imports System.Data.SqlClient
Public Module ClsMod
#Region "Windows API 声明。"
    ''' <summary>
    ''' These are the ANSI ("A") entry points, and handles are declared as 32-bit Integer;
    ''' GetWindowText writes into lpString, so the caller must pass a string already at least cch
    ''' characters long.
    ''' </summary>
    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Public Declare Function FindWindowEx Lib "user32.dll" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    Public Declare Function IsWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Long
    Public Declare Function WinHelp Lib "user32" Alias "WinHelpA" (ByVal hwnd As IntPtr, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Long
    '''''''''''''''''''''''''''''''''''''''''''''''发送消息到指定窗体。'''''''''''''''''''''''''''''''''''''''''''''''
    '''WM_SYSCOMMANNODE 系统命令
    '''SC_CLOSE 关闭窗体
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Sub ReleaseCapture Lib "User32" ()

    '''''''''''''''''''''''''''''''''''''''读取INI配置文件。'''''''''''''''''''''''''''''''''''''''
    Public Declare Function GetPrivateProfileString _
            Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
            ByVal lpKeyName As String, ByVal lpDefault As String, _
            ByVal lpReturnedString As String, ByVal nSize As Integer, _
            ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' This maps to the ANSI write call, which creates the file, section or key as needed; a
    ''' Nothing key removes the whole section and a Nothing value removes the key.
    ''' </summary>
    Public Declare Function WritePrivateProfileStringw Lib "kernel32" _
    Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
#End Region
#Region "读取INI配置文件。"
    ''' <summary>
    ''' sINIFile should be a full path, since GetPrivateProfileString looks for a bare file name in
    ''' the Windows directory.
    ''' </summary>
    Public Function sGetINI(ByVal sINIFile As String, _
                ByVal sSection As String, _
                ByVal skey As String, _
                ByVal sDefault As String) As String

        Dim iLen As Integer 'Length of the returned string (result)
        ' The buffer holds at most 254 characters plus the terminating null, so longer values are
        ' cut. A key's value ends at the first null or at iLen, which trims off the padding; with no
        ' key, the key names stay null-separated up to iLen. A missing key yields sDefault.
        sGetINI = New String(" "c, 255)
        iLen = GetPrivateProfileString(sSection, _
                   skey, _
                   sDefault, _
                   sGetINI, _
                   255, _
                   sINIFile)
        Dim iNull As Integer = sGetINI.IndexOf(Chr(0))
        If skey IsNot Nothing AndAlso iNull >= 0 AndAlso iNull < iLen Then iLen = iNull
        sGetINI = sGetINI.Substring(0, Math.Min(iLen, sGetINI.Length))
    End Function
    ''' <summary>
    ''' INI entries are one line each, so an embedded CR or LF would split the value across lines;
    ''' the ByRef arguments are never changed, sValue must not be Nothing because Replace runs on it
    ''' first, and the API result is dropped, so a failed write goes unnoticed.
    ''' </summary>
    Public Sub WriteIni(ByVal sINIFile As String, _
ByRef sSection As String, ByRef skey As String, ByRef sValue As String)

        'Change New Line characters into spaces .
        WritePrivateProfileStringw(sSection, skey, sValue.Replace(Chr(13), " ").Replace(Chr(10), " "), sINIFile)
    End Sub
    ''' <summary>
    ''' Base of the chain; cmmdata is replaced on every cmmStar call, so one object runs one command
    ''' at a time.
    ''' </summary>
    Public Class ClsAcNex
        Protected cmmdata As SqlCommand
        ''' <summary>
        ''' Shared across every instance of every derived class: it picks shared versus per-object
        ''' credential storage in ClsAcNew and also gates the closed-connection handling in cmmEnd.
        ''' </summary>
        Protected Shared m_ShareUidnPsw As Boolean = True
        ''' <summary>
        ''' Serves both as the command timeout in seconds and as a mode flag: 500 is normal, and 300
        ''' marks that a closed connection was seen; nothing here sets it back, so the change lasts
        ''' for the whole process.
        ''' </summary>
        Protected Shared tDelay As Short = 500
        ''' <summary>
        ''' Called only from Catch blocks, so Err still describes the caught exception when the
        ''' description is logged at the end.
        ''' </summary>
        Private Sub ToNothing( _
cmmdata As SqlCommand, _
objDA As SqlDataAdapter, _
daTable As DataTable _
)
            Try
                Dim i As SByte
                ' The section is named by the current time to the second, so two errors within the
                ' same second share a section and the later values overwrite matching keys.
                Dim iSection As String = CStr(Now)
                Dim iFileN As String = Application.StartupPath & "\ErrLog"
                Dim iINIFile As String
                If Not IO.Directory.Exists(iFileN) Then
                    IO.Directory.CreateDirectory(iFileN)
                End If
                ' One log file per day, under an ErrLog folder beside the executable.
                iINIFile = (iFileN & "\Err_" & Now.ToString("yyyy-MM-dd")) & ".ini"
                If cmmdata.Connection IsNot Nothing Then WritePrivateProfileStringw(iSection, "服务器", cmmdata.Connection.DataSource, iINIFile)
                If cmmdata.Connection IsNot Nothing Then WritePrivateProfileStringw(iSection, "数据库", cmmdata.Connection.Database, iINIFile)
                ' i is SByte, so with more than 128 parameters the loop bound overflows before any
                ' parameter is written, and the empty Catch then skips the remaining lines,
                ' including the error description.
                For i = 0 To cmmdata.Parameters.Count - 1
                    If IsDBNull(cmmdata.Parameters(i).Value) Then
                        WritePrivateProfileStringw(iSection, cmmdata.Parameters(i).ParameterName, "<Null>", iINIFile)
                    ElseIf cmmdata.Parameters(i).ParameterName.IndexOf("Pslwd", StringComparison.OrdinalIgnoreCase) >= 0 Then
                        WritePrivateProfileStringw(iSection, cmmdata.Parameters(i).ParameterName, "******", iINIFile)
                    Else
                        WritePrivateProfileStringw(iSection, cmmdata.Parameters(i).ParameterName, CStr(cmmdata.Parameters(i).Value), iINIFile)
                    End If
                Next
                WritePrivateProfileStringw(iSection, "存储过程" & cmmdata.CommandText & "错误", Err.Description & vbCrLf, iINIFile)
            Catch
            End Try
            ' Disposal sits outside the Try so it runs even when logging fails; daTable is the
            ' caller's own table, so cmmEnd can hand back a disposed table.
            If objDA IsNot Nothing Then objDA.Dispose()
            If cmmdata IsNot Nothing Then cmmdata.Dispose()
            If daTable IsNot Nothing Then daTable.Dispose()
        End Sub
        ''' <summary>
        ''' Derived classes declare a cmmStar with this same signature, which hides this one; each
        ''' calls its base first and then appends, so parameter positions build up in a fixed order.
        ''' </summary>
        Protected Sub cmmStar(ByRef cnndata As SqlConnection, ByRef SName As String)
            cmmdata = New SqlCommand(SName, cnndata)
            cmmdata.CommandTimeout = tDelay
            cmmdata.CommandType = CommandType.StoredProcedure
        End Sub
        ''' <summary>
        ''' A parameter whose Value is Nothing is not sent at all, so the procedure would use its
        ''' default or fail for a missing argument; DBNull sends SQL NULL instead. S and E are
        ''' absolute indices, and the default pair 1,0 makes the loop run zero times.
        ''' </summary>
        Private Sub cmmMod(ByVal S As Byte, ByVal E As Byte)
            Dim i As Byte
            For i = S To E
                If cmmdata.Parameters(i).Value Is Nothing Then cmmdata.Parameters(i).Value = DBNull.Value
            Next

        End Sub
        ''' <summary>
        ''' S and E count from the first parameter the calling class added itself; each derived
        ''' override shifts them past its own leading parameters before they reach cmmMod.
        ''' </summary>
        Protected Sub cmmEnd(ByRef dbVal As DataTable, Optional S As Byte = 1, Optional E As Byte = 0)
            Dim objDA As SqlDataAdapter = Nothing
            Dim dset As DataSet = New DataSet
            Try
                cmmMod(S, E)
                objDA = New SqlDataAdapter(cmmdata)
                ' Once tDelay has become 300, Fill is skipped for every later call, in any
                ' instance.
                If tDelay = 500 Then
                    objDA.Fill(dset)
                    ' The last result set is kept; a procedure that returns none makes Tables(-1)
                    ' throw, which lands in the Catch.
                    dbVal = dset.Tables(dset.Tables.Count - 1)
                End If
            Catch
                ' The state is read after the failure, and And evaluates both sides; setting the
                ' Shared tDelay switches every object in the process to the placeholder path and a
                ' 300-second timeout.
                If cmmdata.Connection.State = ConnectionState.Closed And m_ShareUidnPsw Then
                    MessageBox.Show("SQL数据库连接已关闭,请打开连接再重新登陆系统！")
                    tDelay = 300
                End If
                ' On any other failure dbVal keeps the caller's initial value, Nothing in GetSS,
                ' after ToNothing has disposed it if it was set.
                ToNothing(cmmdata, objDA, dbVal)
            End Try

            ' The placeholder has one column, "No", and zero rows, and it comes back on this call
            ' and on every later one.
            If tDelay = 300 Then
                dbVal = New DataTable
                dbVal.Columns.Add("No")
            End If
        End Sub
        ''' <summary>
        ''' Returns the affected-row count from ExecuteNonQuery, which is -1 when the procedure
        ''' reports no counts; tDelay is not checked, and on failure dbVal stays unchanged, so the
        ''' callers shown, which start at 0, return 0.
        ''' </summary>
        Protected Sub cmmEnd(ByRef dbVal As Integer, Optional S As Byte = 1, Optional E As Byte = 0)
            Try
                cmmMod(S, E)
                dbVal = cmmdata.ExecuteNonQuery
            Catch
                ToNothing(cmmdata, Nothing, Nothing)
            End Try
        End Sub

    End Class
    ''' <summary>
    ''' Adds operator credentials as the first two parameters of every command.
    ''' </summary>
    Public Class ClsAcNew
        Inherits ClsAcNex
        Protected Shared m_iOperationUId As Integer
        Protected Shared m_sPassword As String
        Private n_iOperationUID As Integer
        Private n_sPassword As String
        Public Property OperationUid() As Integer
            Get
                ' The storage is chosen at each read, and switching the flag copies nothing: set
                ' OperationUid to 5 while sharing, turn sharing off, and this instance reads 0
                ' until it is set again.
                Return IIf(m_ShareUidnPsw, m_iOperationUId, n_iOperationUID)
            End Get
            Set(ByVal Value As Integer)
                ' In shared mode a set changes the value seen by every instance at once.
                If m_ShareUidnPsw Then m_iOperationUId = Value Else n_iOperationUID = Value
            End Set
        End Property
        Public Property Password() As String
            Get
                Return IIf(m_ShareUidnPsw, m_sPassword, n_sPassword)
            End Get
            Set(ByVal Value As String)
                If m_ShareUidnPsw Then m_sPassword = Value Else n_sPassword = Value
            End Set
        End Property
        Protected Sub cmmStar(ByRef cnndata As SqlConnection, ByRef SName As String)
            MyBase.cmmStar(cnndata, SName)
            cmmdata.Parameters.Add("@OperationUid", SqlDbType.Int).Value = OperationUid
            cmmdata.Parameters.Add("@Pslwd", SqlDbType.VarChar).Value = Password

        End Sub
        Protected Sub cmmEnd(ByRef dbVal As DataTable, Optional S As Byte = 1, Optional E As Byte = 0)
            ' For example S=0, E=1 becomes 2,3, the two parameters right after the credentials.
            MyBase.cmmEnd(dbVal, S + 2, E + 2)
        End Sub
        Protected Sub cmmEnd(ByRef dbVal As Integer, Optional S As Byte = 1, Optional E As Byte = 0)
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
        Protected Sub cmmEnd(ByRef dbVal As DataTable, Optional S As Byte = 1, Optional E As Byte = 0)
            ' S=0, E=0 becomes 1,1 here, then 3,3 in ClsAcNew, which is the first parameter after
            ' @CID.
            MyBase.cmmEnd(dbVal, S + 1, E + 1)
        End Sub
        Protected Sub cmmEnd(ByRef dbVal As Integer, Optional S As Byte = 1, Optional E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 1, E + 1)
        End Sub
    End Class
    ''' <summary>
    ''' Sets the Shared flag for every object in the process, which changes where all ClsAcNew
    ''' instances read and write their credentials.
    ''' </summary>
    Public Class ClsAcSetShareUidnPsw
        Inherits ClsAcNex
        Public Property ShareUidnPsw() As Boolean
            Get
                Return ClsAcNex.m_ShareUidnPsw
            End Get
            Set(ByVal Value As Boolean)
                ClsAcNex.m_ShareUidnPsw = Value
            End Set
        End Property

    End Class
    Public Class Cls_GetSS
        Inherits ClsAcNew
        ''' <summary>
        ''' Returns the last result table, Nothing after an ordinary failure, or the "No"
        ''' placeholder once a closed connection has been seen.
        ''' </summary>
        Public Function GetSS(ByRef cnndata As SqlConnection) As DataTable
            Dim dt As DataTable = Nothing
            cmmStar(cnndata, "GetSS")
            cmmEnd(dt, 1, 0)
            Return dt
        End Function
    End Class
    Public Class Cls_QuatatixRockey
        Inherits ClsAcNex
        Private m_sPath As String
        Public Property Path() As String
            Get
                Return m_sPath
            End Get
            Set(ByVal Value As String)
                m_sPath = Value
            End Set
        End Property
        Public Function QuatatixRockey(ByRef cnndata As SqlConnection) As Integer
            Dim i As Integer
            cmmStar(cnndata, "QuatatixRockey")
            cmmdata.Parameters.Add("@RPath", SqlDbType.VarChar).Value = m_sPath
            cmmEnd(i, 1, 0)
            Return i
        End Function
    End Class
    Public Class Cls_AttachDatabase
        Inherits ClsAcNex
        Private m_sDatabaseName As String
        Public Property DatabaseName() As String
            Get
                Return m_sDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sDatabaseName = Value
            End Set
        End Property
        Private m_sQuatatixRole As String
        Public Property QuatatixRole() As String
            Get
                Return m_sQuatatixRole
            End Get
            Set(ByVal Value As String)
                m_sQuatatixRole = Value
            End Set
        End Property
        Private m_sRolePassword As String
        Public Property RolePassword() As String
            Get
                Return m_sRolePassword
            End Get
            Set(ByVal Value As String)
                m_sRolePassword = Value
            End Set
        End Property
        Private m_sRPath As String
        Public Property RPath() As String
            Get
                Return m_sRPath
            End Get
            Set(ByVal Value As String)
                m_sRPath = Value
            End Set
        End Property
        Public Function AttachDatabase(ByRef cnndata As SqlConnection) As Integer
            Dim i As Integer
            cmmStar(cnndata, "AttachDatabase")
            With cmmdata.Parameters
                .Add("@DatabaseName", SqlDbType.VarChar).Value = m_sDatabaseName
                .Add("@QuatatixRole", SqlDbType.VarChar).Value = m_sQuatatixRole
                .Add("@RolePslwd", SqlDbType.VarChar).Value = m_sRolePassword
                .Add("@RPath", SqlDbType.VarChar).Value = m_sRPath
            End With
            cmmEnd(i, 1, 0)
            Return i
        End Function
    End Class
    Public Class Cls_LinkDB
        Inherits ClsAcNex
        Private m_sDatabaseName As String
        Public Property DatabaseName() As String
            Get
                Return m_sDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sDatabaseName = Value
            End Set
        End Property
        Private m_sDB_DataFile As String
        Public Property DB_DataFile() As String
            Get
                Return m_sDB_DataFile
            End Get
            Set(ByVal Value As String)
                m_sDB_DataFile = Value
            End Set
        End Property
        Private m_sDB_LogFile As String
        Public Property DB_LogFile() As String
            Get
                Return m_sDB_LogFile
            End Get
            Set(ByVal Value As String)
                m_sDB_LogFile = Value
            End Set
        End Property
        ''' <summary>
        ''' Runs SQL Server's system procedure sp_attach_db with the data file as filename1 and the
        ''' log file as filename2, without credentials.
        ''' </summary>
        Public Function LinkDB(ByRef cnndata As SqlConnection) As Integer
            Dim i As Integer
            cmmStar(cnndata, "sp_attach_db")
            With cmmdata.Parameters
                .Add("@dbname", SqlDbType.VarChar).Value = m_sDatabaseName
                .Add("@filename1", SqlDbType.VarChar).Value = m_sDB_DataFile
                .Add("@filename2", SqlDbType.VarChar).Value = m_sDB_LogFile
            End With
            cmmEnd(i, 1, 0)
            Return i
        End Function

    End Class
    Public Class Cls_FullTextSearch
        Inherits ClsAcNew
        ''' <summary>
        ''' Sends only the two credential parameters, and returns the affected-row count, or 0 after
        ''' a failure.
        ''' </summary>
        Public Function FullTextSearch(cnndata As SqlConnection) As Integer
            Dim i As Integer
            cmmStar(cnndata, "FullTextSearch")
            cmmEnd(i, 1, 0)
            Return i
        End Function
    End Class
#End Region
End Module
