' Wraps Win32 window, help and INI-file calls, lists databases on a SQL Server, and provides a
' small class chain for running stored procedures. A caller sets server, database and the shared
' login on a Cls_ConnectDb and calls Connect to get an open SqlConnection or Nothing. A
' ClsAcNex-derived class then calls cmmStar to create the stored-procedure command, with each
' level of the chain adding its own leading parameters. It adds its own parameters and calls
' cmmEnd, which shifts the caller's parameter indexes past those leading ones before executing.
' Login values, the sharing flag and the timeout are held in Shared fields, so every instance in
' the process uses the same ones.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Module ClsMod
    'API声明

    ' Gets the title of a window
    Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    ' Finds a child window of hWnd1, after hWnd2, by class name lpsz1 and caption lpsz2
    Public Declare Function FindWindowEx Lib "user32.dll" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    '判断窗口是否存在
    Public Declare Function IsWindow Lib "user32" Alias "IsWindow" (ByVal hwnd As Integer) As Integer
    'Change Title of Window
    Public Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hwnd As Integer) As Long
    '打开帮助文件
    Declare Function WinHelp Lib "user32" Alias "WinHelpA" (ByVal hwnd As IntPtr, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Long
    '发送消息函数
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    '解除窗体的捕获
    Declare Sub ReleaseCapture Lib "User32" ()
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileStringw Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' 读配置文件中的字符串
    ''' </summary>
    ''' <param name="sINIFile">Ini文件(.ini):</param>
    ''' <param name="sSection">段名:Setup部件安装标志</param>
    ''' <param name="skey">关键字:SetupEDI</param>
    ''' <param name="sDefault">关键字的默认值:oValue</param>
    ''' <returns>返回读出的字符串</returns>
    ''' <remarks></remarks>
    Public Function sGetINI(ByVal sINIFile As String, ByVal sSection As String, ByVal skey As String, ByVal sDefault As String) As String
        Dim s As String
        Dim sRC As Integer
        ' The API fills this 255-character buffer in place, so a longer value is cut to what fits,
        ' and the terminating null takes the last slot.
        s = New String(" "c, 255)
        sRC = GetPrivateProfileString(sSection, skey, _
                                      sDefault, s, 255, sINIFile)
        ' The API returns how many characters it copied, not counting the null, so the substring
        ' keeps just the value; a missing key with sDefault "x" gives sRC 1 and returns "x".
        sGetINI = s.Substring(0, sRC)
    End Function

    ''' <summary>
    ''' 写配置文件中的字符串
    ''' </summary>
    ''' <param name="sINIFile">Ini文件(C:\Windows\setup.ini):</param>
    ''' <param name="sSection">段名(Setup部件安装标志):</param>
    ''' <param name="skey">关键字:SetupEDI</param>
    ''' <param name="sValue">关键字的值:oValue</param>
    ''' <remarks></remarks>
    Public Sub WriteIni(ByVal sINIFile As String, ByRef sSection As String, ByRef skey As String, ByRef sValue As String) '段落无法保存回车，除编辑器标准换行符，暂无法处理
        ' INI values are single-line, so each CR and LF becomes a space: "a" & vbCrLf & "b" is
        ' written as "a  b", with two spaces.
        Dim tValue As String = sValue.Replace(vbCr, " ").Replace(vbLf, " ")
        WritePrivateProfileStringw(sSection, skey, tValue, sINIFile)
    End Sub


    ''' <summary>
    ''' 获取服务器datasbase的所有数据库
    ''' </summary>
    ''' <param name="ServerName"></param>
    ''' <param name="fal"></param>
    ''' <returns>所有数据库</returns>
    ''' <remarks></remarks>
    Public Function GetServerS(ByVal ServerName As String, Optional ByVal fal As Boolean = True) As String()
        Dim lsCnData As New Cls_ConnectDb
        Dim cnnData As SqlConnection
        Dim adp As SqlDataAdapter
        Dim dbTem As New DataTable
        Dim sSQLS As String
        ' The list is read through master, so the login used by Connect must be able to read it
        ' there.
        lsCnData.ServerName = ServerName
        lsCnData.DatabaseName = "master"
        cnnData = lsCnData.Connect()
        ' A failed connection gives an empty array rather than an error, and isHasDb reads that as
        ' "not found".
        If cnnData Is Nothing Then Return New String() {}

        ' Only databases whose status equals one of these two values are returned; the server's
        ' other databases are left out.
        sSQLS = "select name from sysdatabases where status=4194312 or status=1077936136"

        adp = New SqlDataAdapter(sSQLS, cnnData)
        ' The connection is disposed even when Fill throws, and the exception still reaches the
        ' caller.
        Try
            adp.Fill(dbTem)
        Finally
            cnnData.Dispose()
        End Try

        ' With no rows this declares a bound of -1, which is an empty array.
        Dim myDatabases(dbTem.Rows.Count - 1) As String

        Dim i As Int16
        For i = 0 To dbTem.Rows.Count - 1
            ' fal True keeps names as stored; False upper-cases them, which lets isHasDb compare
            ' without regard to case.
            myDatabases(i) = IIf(fal, dbTem.Rows(i).Item(0).ToString, dbTem.Rows(i).Item(0).ToString.ToUpper)
        Next

        cnnData.Dispose()
        Return myDatabases
    End Function


    ''' <summary>
    ''' 判断数据库是否存在
    ''' </summary>
    ''' <param name="SV">数据库服务器名</param>
    ''' <param name="DB">数据库名</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function isHasDb(ByVal SV As String, ByVal DB As String) As Boolean
        ' Both sides are upper-cased, so "Sales" matches a database named "SALES"; a failed
        ' connection returns False.
        Return Array.IndexOf(GetServerS(SV, False), DB.ToUpper) > -1
    End Function

    ''' <summary>
    ''' Base for the stored-procedure wrappers. cmmStar must run before cmmEnd, because cmmEnd works
    ''' on the command that cmmStar last stored in cmmdata.
    ''' </summary>
    Public Class ClsAcNex        '根目录命令基类
        Protected cmmdata As SqlCommand
        ''' <summary>
        ''' Shared by all derived classes. When True, ClsAcNew keeps one login for every instance,
        ''' and a closed connection during a table query switches the whole process to the fallback
        ''' in cmmEnd.
        ''' </summary>
        Protected Shared m_ShareUidnPsw As Boolean = True
        ''' <summary>
        ''' Used both as the command timeout in seconds and as a mode flag: 500 is normal, and 300
        ''' means a closed connection was seen, so table queries are no longer run.
        ''' </summary>
        Protected Shared tDelay As Int16 = 500
        Protected Sub cmmStar(ByRef cnndata As SqlConnection, ByRef SName As String)
            cmmdata = New SqlClient.SqlCommand(SName, cnndata)
            '设置各类参数型别及默认参数
            cmmdata.CommandTimeout = tDelay
            cmmdata.CommandType = CommandType.StoredProcedure
        End Sub
        ''' <summary>
        ''' Logs the failed call to ErrLog\Err_&lt;date&gt;.ini under a section named by the current
        ''' time, with one key per parameter, then disposes the adapter, command and table. Any
        ''' error while logging is swallowed so the disposal still happens.
        ''' </summary>
        Private Sub ToNothing(ByVal cmmdata As SqlCommand, ByVal objDA As SqlDataAdapter, ByVal daTable As DataTable)
            '中止错误处理
            Try
                Dim i As SByte
                Dim timeC As String = Now()
                Dim errPath As String = System.Windows.Forms.Application.StartupPath & "\ErrLog"
                If Not System.IO.Directory.Exists(errPath) Then
                    System.IO.Directory.CreateDirectory(errPath)
                End If
                errPath &= "\Err_" & Now.ToShortDateString.Replace("/", "-") & ".ini"
                If cmmdata.Connection IsNot Nothing Then
                    WritePrivateProfileStringw(timeC, "服务器", cmmdata.Connection.DataSource, errPath)
                    WritePrivateProfileStringw(timeC, "数据库", cmmdata.Connection.Database, errPath)
                End If
                For i = 0 To cmmdata.Parameters.Count - 1
                    If IsDBNull(cmmdata.Parameters(i).Value) Then
                        WritePrivateProfileStringw(timeC, cmmdata.Parameters(i).ParameterName, "<Null>", errPath)
                    ElseIf cmmdata.Parameters(i).ParameterName = "@Pslwd" Then
                        WritePrivateProfileStringw(timeC, cmmdata.Parameters(i).ParameterName, "<Hidden>", errPath)
                    Else
                        WritePrivateProfileStringw(timeC, cmmdata.Parameters(i).ParameterName, cmmdata.Parameters(i).Value, errPath)
                    End If
                Next
                ' Err still holds the exception that sent control here, so its description is
                ' stored under a key that names the procedure.
                WritePrivateProfileStringw(timeC, "存储过程" & cmmdata.CommandText & "错误", Err.Description & vbCrLf, errPath)
            Catch

            End Try
            If Not objDA Is Nothing Then objDA.Dispose()
            If Not cmmdata Is Nothing Then cmmdata.Dispose()
            If Not daTable Is Nothing Then daTable.Dispose()
        End Sub

        ''' <summary>
        ''' Replaces Nothing with DBNull for the parameters at absolute indexes S to E, inclusive;
        ''' when S is greater than E, as with the defaults 1 and 0, nothing changes.
        ''' </summary>
        Private Sub cmmMod(ByVal S As Byte, ByVal E As Byte)
            '当值为空时，改为空值
            Dim i As Byte
            For i = S To E
                If cmmdata.Parameters(i).Value Is Nothing Then
                    cmmdata.Parameters(i).Value = DBNull.Value
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns the last table of the result set. On failure the passed-in table is disposed
        ''' through ToNothing. When tDelay is 300, whether set now or earlier, the caller instead
        ''' gets a new table with a single "No" column and no rows.
        ''' </summary>
        Protected Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            Dim i As Byte
            Dim myDS As New DataSet
            Dim objDA As SqlDataAdapter = Nothing
            Try
                cmmMod(S, E)
                objDA = New SqlDataAdapter(cmmdata)
                ' Once tDelay has become 300, the query is skipped on every later call in the
                ' process.
                If tDelay = 500 Then
                    objDA.Fill(myDS)
                    dbVal = myDS.Tables(myDS.Tables.Count - 1)
                End If
            Catch
                ' Only when sharing is on is a closed connection treated as a lost session: the
                ' user is told to log in again, and tDelay is switched to 300.
                If cmmdata.Connection.State = ConnectionState.Closed And m_ShareUidnPsw Then
                    MessageBox.Show("SQL数据库连接已关闭,请打开连接再重新登陆系统！")
                    tDelay = 300
                End If
                ToNothing(cmmdata, objDA, dbVal)
            End Try
            If tDelay = 300 Then
                dbVal = New DataTable
                dbVal.Columns.Add("No")
            End If
        End Sub

        ''' <summary>
        ''' Returns the count that ExecuteNonQuery reports; on failure dbVal keeps whatever the
        ''' caller held, and the error is logged, not raised.
        ''' </summary>
        Protected Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            Try
                cmmMod(S, E)
                dbVal = cmmdata.ExecuteNonQuery
            Catch
                ToNothing(cmmdata, Nothing, Nothing)
            End Try
        End Sub
    End Class

    Public Class ClsAcNew
        Inherits ClsAcNex
        '登录Nation用户授权名
        Protected Shared m_iOperationUId As Integer
        Protected Shared m_sPassword As String
        Private n_iOperationUID As Integer
        Private n_sPassword As String
        ''' <summary>
        ''' Reads and writes the shared field or the per-instance field according to m_ShareUidnPsw
        ''' at that moment, so a value set before the flag changes is not seen after it.
        ''' </summary>
        Public Property OperationUid() As Integer
            Get
                Return IIf(m_ShareUidnPsw, m_iOperationUId, n_iOperationUID)
            End Get
            Set(ByVal Value As Integer)
                If m_ShareUidnPsw Then
                    m_iOperationUId = Value
                Else
                    n_iOperationUID = Value
                End If
            End Set
        End Property
        Public Property Password() As String
            Get
                Return IIf(m_ShareUidnPsw, m_sPassword, n_sPassword)
            End Get
            Set(ByVal Value As String)
                If m_ShareUidnPsw Then
                    m_sPassword = Value
                Else
                    n_sPassword = Value
                End If
            End Set
        End Property
        Protected Sub cmmStar(ByRef cnndata As SqlConnection, ByRef SName As String)
            MyBase.cmmStar(cnndata, SName)
            '设置各类参数型别及默认参数
            cmmdata.Parameters.Add("@OperationUid", SqlDbType.Int).Value = OperationUid
            cmmdata.Parameters.Add("@Pslwd", SqlDbType.VarChar).Value = Password
            '体登陆者校验设置
        End Sub
        ''' <summary>
        ''' Adding 2 lets a caller count indexes from its own first parameter: passing 1,1 reaches
        ''' absolute index 3. This holds only when the command came from this class's cmmStar.
        ''' </summary>
        Protected Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 2, E + 2)
        End Sub
        Protected Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 2, E + 2)
        End Sub
    End Class
    Public Class ClsAcNec
        Inherits ClsAcNew
        '登录Nation用户
        Protected m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Protected Sub cmmStar(ByRef cnndata As SqlConnection, ByRef SName As String)
            MyBase.cmmStar(cnndata, SName)
            '设置各类参数型别及默认参数
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = m_iCID
        End Sub
        Protected Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 1, E + 1)
        End Sub
        Protected Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 1, E + 1)
        End Sub
    End Class
    ''' <summary>
    ''' Setting ShareUidnPsw changes the Shared flag seen by every ClsAcNew-derived instance and by
    ''' cmmEnd's closed-connection handling.
    ''' </summary>
    Public Class ClsAcSetShareUidnPsw
        Inherits ClsAcNex
        '设置登录用户是否为单个时间共用
        Public Property ShareUidnPsw() As Boolean
            Get
                ShareUidnPsw = m_ShareUidnPsw
            End Get
            Set(ByVal Value As Boolean)
                m_ShareUidnPsw = Value
            End Set
        End Property
    End Class

    Public Class Cls_ConnectDb
        Private m_sServerName As String
        Private m_sDatabaseName As String
        '给Nation校验用
        Protected Shared m_sUser_Uid As String
        Protected Shared m_sUser_Pwd As String

        Public ReadOnly Property thisCpName() As String
            Get
                Return System.Windows.Forms.SystemInformation.ComputerName
            End Get
        End Property
        Public Property ServerName() As String
            Get
                ServerName = m_sServerName
            End Get
            Set(ByVal Value As String)
                m_sServerName = Value
            End Set
        End Property
        Public Property DatabaseName() As String
            Get
                DatabaseName = m_sDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sDatabaseName = Value
            End Set
        End Property
        '给Nation校验用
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
        '如果连接失败返回nothing
        Public Function Connect(Optional ByVal conStr As String = Nothing) As SqlConnection
            Dim cnnData As SqlConnection
            Dim tstr As String = ""
            Try
                If SystemInformation.ComputerName.ToUpper = m_sServerName.ToUpper Then
                    tstr = "workstation id=" & m_sServerName & ";packet size=4096;integrated security=SSPI;data source=" & m_sServerName & ";persist security info=False;initial catalog=" & m_sDatabaseName
                ElseIf conStr Is Nothing Then
                    ' Appending "" turns an unset value into an empty string before it is given to
                    ' the builder.
                    tstr = (New SqlConnectionStringBuilder With {.PacketSize = 4096, .UserID = m_sUser_Uid & "", .Password = m_sUser_Pwd & "", .DataSource = m_sServerName, .PersistSecurityInfo = False, .InitialCatalog = m_sDatabaseName & ""}).ConnectionString
                Else
                    tstr = conStr
                End If
                cnnData = New SqlClient.SqlConnection(tstr)
                cnnData.Open()
                Connect = cnnData
                '错误处理程序
            Catch
                ' conStr is reused to hold the timestamp that names the log section.
                conStr = Now()
                WritePrivateProfileStringw(conStr, "ConnectDb连接错误", Err.Description, System.Windows.Forms.Application.StartupPath & "\ErrLog\Err_" & Now.ToShortDateString.Replace("/", "-") & ".err")
                ' Masks the password before logging: "Password=abc;Data Source=x" becomes
                ' "Password=***;Data Source=x", and a quoted value is replaced whole.
                Dim logStr As String = Regex.Replace(tstr, "(pwd|password)\s*=\s*(""[^""]*""|[^;]*)", "$1=***", RegexOptions.IgnoreCase)
                WritePrivateProfileStringw(conStr, "连接字符串", logStr, System.Windows.Forms.Application.StartupPath & "\ErrLog\Err_" & Now.ToShortDateString.Replace("/", "-") & ".err")
                Connect = Nothing
            End Try
        End Function
    End Class

    Public Class Cls_AddQuatatix_Sys
        Inherits ClsAcNew
        '系统配置分录

        Private m_sInfoName As String
        Private m_sInfoValue As String



        Public Property InfoName() As String
            Get
                InfoName = m_sInfoName
            End Get
            Set(ByVal Value As String)
                m_sInfoName = Value
            End Set
        End Property

        Public Property InfoValue() As String
            Get
                InfoValue = m_sInfoValue
            End Get
            Set(ByVal Value As String)
                m_sInfoValue = Value
            End Set
        End Property


        Public Function AddQuatatix_Sys(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "AddQuatatix_Sys")
            With cmmdata.Parameters
                .Add("@InfoName", SqlDbType.VarChar).Value = m_sInfoName
                .Add("@InfoValue", SqlDbType.VarChar).Value = m_sInfoValue
            End With
            ' Passing the function name ByRef makes the rows-affected count the return value, or 0
            ' if the call fails. The range 1,1 maps to index 3, so only @InfoValue is turned into
            ' DBNull when it is Nothing.
            cmmEnd(AddQuatatix_Sys, 1, 1)
        End Function


    End Class

End Module
