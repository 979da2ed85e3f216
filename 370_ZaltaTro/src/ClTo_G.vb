' Wraps stored procedures, one class per procedure, and adds Cls_GetConnect, which decides whether
' a caller's SqlConnection can be reused or a new one must be opened through ClTo_C.Cls_ConnectDb.
' A wrapper is used by setting its properties, then calling its method with a connection. The
' method calls CmmStar with the connection and procedure name, adds parameters to CmmData from the
' fields, and passes its own return variable to CmmEnd. Output parameters are read only after
' CmmEnd, in most wrappers only when the integer it leaves is nonzero. Fields keep outputs and
' defaulted inputs between calls on one instance.
Imports System.Text
Imports System.Windows.Forms
Partial Public Module ClTo_G

    ''' <summary>
    ''' Holds a target server and database (gServer, gDatabase), a current pair, a previous pair and
    ''' login credentials; GetConnect compares these to choose between the caller's connection and a
    ''' new one.
    ''' </summary>
    Public Class Cls_GetConnect
        Private m_sgServer As String
        Private m_sgDatabase As String
        ''' <summary>
        ''' The previous pair is written only through PrevServer and PrevDatabase. GetConnect reads
        ''' it but never updates it, so the caller must record the pair it connected with for any
        ''' reuse to happen.
        ''' </summary>
        Private m_sPrevServer As String
        Private m_sPrevDatabase As String
        Private m_sCurrentServer As String
        Private m_sCurrentDatabase As String
        ''' <summary>
        ''' Role name and password are copied onto each new Cls_ConnectDb as User_uid and User_Pwd;
        ''' when the caller's connection is reused they play no part.
        ''' </summary>
        Private m_sRoleName As String
        Private m_sRolePassword As String
        ''' <summary>
        ''' Returns currCnnDATA itself when the current pair matches the previous pair and
        ''' currCnnDATA is not Nothing; otherwise it returns the connection from a new
        ''' Cls_ConnectDb. If anything throws, the error is logged and the function returns Nothing,
        ''' since its return variable is never assigned on that path.
        ''' </summary>
        Public Function GetConnect(ByVal currCnnDATA As SqlClient.SqlConnection) As SqlClient.SqlConnection
            Dim CnnDATA As ClTo_C.Cls_ConnectDb
            Try
                ' And binds tighter than Or, so this reads (current matches target) Or (current
                ' database is empty), and a Nothing database also equals "" here. In the first
                ' case the assignments change nothing, so in effect only an empty current database
                ' moves the pair, server included, to the target. Example: current "A"/"" with
                ' target "B"/"X" becomes "B"/"X".
                If m_sCurrentServer = m_sgServer And m_sCurrentDatabase = m_sgDatabase Or m_sCurrentDatabase = "" Then
                    m_sCurrentDatabase = m_sgDatabase
                    m_sCurrentServer = m_sgServer
                End If

                ' Reuse needs both names to equal the previous pair and a non-Nothing connection.
                ' The connection's state is not examined, so a closed connection that is passed in
                ' is handed back as it is.
                If m_sCurrentServer = m_sPrevServer And m_sCurrentDatabase = m_sPrevDatabase And Not currCnnDATA Is Nothing Then
                    GetConnect = currCnnDATA
                Else
                    ' A new Cls_ConnectDb is created on every miss and filled from the current
                    ' pair, not from gServer and gDatabase directly. Connect is called with
                    ' Nothing, and its return becomes the result.
                    CnnDATA = New ClTo_C.Cls_ConnectDb
                    CnnDATA.DatabaseName = m_sCurrentDatabase
                    CnnDATA.ServerName = m_sCurrentServer
                    CnnDATA.User_Pwd = m_sRolePassword
                    CnnDATA.User_uid = m_sRoleName
                    GetConnect = CnnDATA.Connect(Nothing)
                End If
            Catch ex As Exception
                ' The exception is swallowed after logging. WritePrivateProfileStringw gets Now, a
                ' fixed section label, Err.Description and ErrLog.ini in Application.StartupPath,
                ' so the caller only sees a Nothing result.
                Call WritePrivateProfileStringw(Now, "GetConnect连接错误", Err.Description, Application.StartupPath & "\ErrLog.ini")
            End Try
        End Function
        ''' <summary>
        ''' Target server; GetConnect copies it into CurrentServer only when the current database is
        ''' empty.
        ''' </summary>
        Public Property gServer() As String
            Get
                Return m_sgServer
            End Get
            Set(ByVal Value As String)
                m_sgServer = Value
            End Set
        End Property
        ''' <summary>
        ''' cccccer reads and writes the same m_sgServer field as gServer, so setting either one
        ''' changes both.
        ''' </summary>
        Public Property cccccer() As String
            Get
                cccccer = m_sgServer
            End Get
            Set(ByVal Value As String)
                m_sgServer = Value
            End Set
        End Property
        ''' <summary>
        ''' Target database; GetConnect copies it into CurrentDatabase only when the current
        ''' database is empty.
        ''' </summary>
        Property gDatabase() As String
            Get
                Return m_sgDatabase
            End Get
            Set(ByVal Value As String)
                m_sgDatabase = Value
            End Set
        End Property

        ''' <summary>
        ''' Compared with CurrentServer to decide reuse; GetConnect never writes it, so it holds
        ''' whatever the caller last assigned.
        ''' </summary>
        Property PrevServer() As String
            Get
                Return m_sPrevServer
            End Get
            Set(ByVal Value As String)
                m_sPrevServer = Value
            End Set
        End Property

        Property PrevDatabase() As String
            Get
                Return m_sPrevDatabase
            End Get
            Set(ByVal Value As String)
                m_sPrevDatabase = Value
            End Set
        End Property

        ''' <summary>
        ''' If CurrentServer and a non-empty CurrentDatabase are set to values that differ from the
        ''' target, GetConnect connects to them instead. The target is not consulted again until
        ''' CurrentDatabase is emptied.
        ''' </summary>
        Property CurrentServer() As String
            Get
                Return m_sCurrentServer
            End Get
            Set(ByVal Value As String)
                m_sCurrentServer = Value
            End Set
        End Property

        ''' <summary>
        ''' An empty or Nothing value here is the only thing that makes GetConnect fall back to the
        ''' target pair.
        ''' </summary>
        Property CurrentDatabase() As String
            Get
                Return m_sCurrentDatabase
            End Get
            Set(ByVal Value As String)
                m_sCurrentDatabase = Value
            End Set
        End Property
        Property RoleName() As String
            Get
                Return m_sRoleName
            End Get
            Set(ByVal Value As String)
                m_sRoleName = Value
            End Set
        End Property

        Property RolePassword() As String
            Get
                Return m_sRolePassword
            End Get
            Set(ByVal Value As String)
                m_sRolePassword = Value
            End Set
        End Property

    End Class


    Public Class Cls_GetCategoryInfo
        Inherits ClsAcNex
        ''' <summary>
        ''' The field is a Long, but the property and the SqlDbType.Int parameter are Integer-sized,
        ''' so only Integer-range values come through the property.
        ''' </summary>
        Private m_iCID As Long
        Property CID() As Integer
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Function GetCategoryInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetCategoryInfo")
            CmmData.Parameters.Add("@FolderID", SqlDbType.Int).Value = m_iCID
            CmmEnd(GetCategoryInfo, 1, 0, 999)
        End Function

    End Class


    Public Class Cls_GetCatalogFileNO
        Inherits ClsAcNew
        ''' <summary>
        ''' An Integer field sits behind a Long property, so the setter narrows each assignment. A
        ''' value outside Integer range throws OverflowException there, before any database call.
        ''' </summary>
        Private m_iFileNO As Integer
        Property FileNO() As Long
            Get
                Return m_iFileNO
            End Get
            Set(ByVal Value As Long)
                m_iFileNO = Value
            End Set
        End Property
        Function GetCatalogFileNO(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getcatalog")
            CmmData.Parameters.Add("@CID", SqlDbType.BigInt).Value = m_iFileNO
            CmmData.Parameters.Add("@XML", SqlDbType.SmallInt).Value = -111
            CmmEnd(GetCatalogFileNO, 1, 0)
        End Function

    End Class
    ''' <summary>
    ''' Sends TopNum and XML to GetCatalogList and returns the resulting table.
    ''' </summary>
    Public Class Cls_GetCatalogList : Inherits ClsAcNec
        ''' <summary>
        ''' TopNum is set through a Short property and goes out as SmallInt, so it stays within
        ''' -32768 to 32767 even though the field is an Integer.
        ''' </summary>
        Private m_iTopNum As Integer
        Private m_iXML As Integer
        '_____________ Method and Property
        '获取节点
        Function GetCatalogList(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetCatalogList")
            CmmData.Parameters.Add("@TopNum", SqlDbType.SmallInt).Value = m_iTopNum
            CmmData.Parameters.Add("@XML", SqlDbType.Int).Value = m_iXML
            CmmEnd(GetCatalogList, 1, 0, 999)
        End Function

        Property TopNum() As Short
            Get
                Return m_iTopNum
            End Get
            Set(ByVal Value As Short)
                m_iTopNum = Value
            End Set
        End Property
        Property XML() As Integer
            Get
                Return m_iXML
            End Get
            Set(ByVal Value As Integer)
                m_iXML = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Takes no inputs: the call is CmmStar followed directly by CmmEnd, so repeated calls on one
    ''' instance send identical requests.
    ''' </summary>
    Public Class Cls_GetQuatatix_Sys : Inherits ClsAcNex
        Function GetQuatatix_Sys(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetQuatatix_Sys")
            CmmEnd(GetQuatatix_Sys, 1, 0, 999)
        End Function

    End Class
    Public Class Cls_GetRole : Inherits ClsAcNex
        Private m_iID As Integer
        Function GetRole(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetRole")
            CmmData.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID
            CmmEnd(GetRole, 1, 0, 999)
        End Function
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Sends LocalServerName and Name to getservers. An unset string leaves the parameter's Value
    ''' as Nothing, which ADO.NET treats as not supplied, so the procedure's own default applies or
    ''' the call fails.
    ''' </summary>
    Public Class Cls_GetServers : Inherits ClsAcNew
        Private m_sLocalServerName As String
        Private m_sName As String
        Public Property LocalServerName() As String
            Get
                Return m_sLocalServerName
            End Get
            Set(ByVal Value As String)
                m_sLocalServerName = Value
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

        Function GetServers(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getservers")
            ' The Add calls inside this With name CmmData.Parameters in full, so the With block
            ' adds nothing; the behaviour is the same either way.
            With CmmData.Parameters
                CmmData.Parameters.Add("@LocalServerName", SqlDbType.VarChar).Value = m_sLocalServerName
                CmmData.Parameters.Add("@Name", SqlDbType.VarChar).Value = m_sName
            End With
            ' CmmEnd gets 1, 1 here, where most table-returning wrappers pass 1, 0.
            CmmEnd(GetServers, 1, 1)
        End Function
    End Class
    Public Class Cls_GetGeog : Inherits ClsAcNex

        Function GetGeog(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetGeog")
            CmmEnd(GetGeog, 1, 0, 999)
        End Function

    End Class
    Public Class Cls_GetEmergency : Inherits ClsAcNex

        Function GetEmergency(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetEmergency")
            CmmEnd(GetEmergency, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Sends DatabaseName and ServerName to getdbname. CmmEnd is given 0, 0 instead of the 1, 0
    ''' used by most wrappers.
    ''' </summary>
    Public Class Cls_GetDbName : Inherits ClsAcNew
        Private m_sDatabaseName As String
        Private m_sServerName As String
        Public Property DatabaseName() As String
            Get
                Return m_sDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sDatabaseName = Value
            End Set
        End Property
        Public Property ServerName() As String
            Get
                Return m_sServerName
            End Get
            Set(ByVal Value As String)
                m_sServerName = Value
            End Set
        End Property

        Function GetDbName(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getdbname")
            CmmData.Parameters.Add("@DatabaseName", SqlDbType.VarChar).Value = m_sDatabaseName
            CmmData.Parameters.Add("@ServerName", SqlDbType.VarChar).Value = m_sServerName
            CmmEnd(GetDbName, 0, 0)
        End Function

    End Class
    ''' <summary>
    ''' Sends ID, Suffix, Batch and Temp to GetFileTemp and returns the table.
    ''' </summary>
    Public Class Cls_GetFileTemp : Inherits ClsAcNew

        Private m_iID As Long
        Private m_sSuffix As String
        Private m_iBatch As Integer
        ''' <summary>
        ''' Temp is a String but is sent as SqlDbType.Int, so it must hold an integer in text form,
        ''' such as "3", for the value to convert when the command runs.
        ''' </summary>
        Private m_sTemp As String
        Public Property ID() As Long
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Long)
                m_iID = Value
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

        Public Property Batch() As Integer
            Get
                Return m_iBatch
            End Get
            Set(ByVal Value As Integer)
                m_iBatch = Value
            End Set
        End Property

        Public Property Temp() As String
            Get
                Return m_sTemp
            End Get
            Set(ByVal Value As String)
                m_sTemp = Value
            End Set
        End Property

        Function GetFileTemp(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetFileTemp")
            With CmmData.Parameters
                .Add("@ID", SqlDbType.BigInt).Value = m_iID
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Batch", SqlDbType.Int).Value = m_iBatch
                .Add("@Temp", SqlDbType.Int).Value = m_sTemp
            End With

            CmmEnd(GetFileTemp, 1, 0)
        End Function


    End Class
    ''' <summary>
    ''' Sends PID, Para and ContS to GetFileCID and returns the table.
    ''' </summary>
    Public Class Cls_GetFileCID : Inherits ClsAcNew

        Private m_iPID As Long
        Private m_sPara As String
        Private m_sContS As String
        Public Property PID() As Long
            Get
                Return m_iPID
            End Get
            Set(ByVal Value As Long)
                m_iPID = Value
            End Set
        End Property

        Public Property Para() As String
            Get
                Return m_sPara
            End Get
            Set(ByVal Value As String)
                m_sPara = Value
            End Set
        End Property

        Public Property ContS() As String
            Get
                Return m_sContS
            End Get
            Set(ByVal Value As String)
                m_sContS = Value
            End Set
        End Property

        ''' <summary>
        ''' The connection is taken ByVal. If cnndata is reassigned in this method or by a ByRef
        ''' callee, only this local copy changes, and the caller's variable keeps the old
        ''' connection.
        ''' </summary>
        Function GetFileCID(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetFileCID")
            With CmmData.Parameters
                .Add("@PID", SqlDbType.BigInt).Value = m_iPID
                .Add("@Para", SqlDbType.VarChar).Value = m_sPara
                .Add("@ContS", SqlDbType.VarChar).Value = m_sContS
            End With

            CmmEnd(GetFileCID, 1, 0)
        End Function


    End Class
    ''' <summary>
    ''' Takes no inputs and returns the table from GetFile2Disk.
    ''' </summary>
    Public Class Cls_GetFile2Disk : Inherits ClsAcNec

        Function GetFile2Disk(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetFile2Disk")
            CmmEnd(GetFile2Disk, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Sends DayBookID to getdaybookfile; an unset id goes out as 0.
    ''' </summary>
    Public Class Cls_GetDayBookFile : Inherits ClsAcNec

        Private m_iDayBookID As Integer
        Public Property DayBookID() As Integer
            Get
                Return m_iDayBookID
            End Get
            Set(ByVal Value As Integer)
                m_iDayBookID = Value
            End Set
        End Property
        Function GetDayBookFile(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getdaybookfile")
            CmmData.Parameters.Add("@DayBookID", SqlDbType.Int).Value = m_iDayBookID
            CmmEnd(GetDayBookFile, 1, 0, 999)
        End Function

    End Class


    ''' <summary>
    ''' Sends BorrowID to GetBorrowFile; an unset id goes out as 0.
    ''' </summary>
    Public Class Cls_GetBorrowFile : Inherits ClsAcNec
        Private m_iBorrowID As Integer
        Public Property BorrowID() As Integer
            Get
                Return m_iBorrowID
            End Get
            Set(ByVal Value As Integer)
                m_iBorrowID = Value
            End Set
        End Property
        Function GetBorrowFile(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetBorrowFile")
            CmmData.Parameters.Add("@BorrowID", SqlDbType.Int).Value = m_iBorrowID
            CmmEnd(GetBorrowFile, 1, 0, 999)
        End Function
    End Class
    Public Class Cls_GetSysPara : Inherits ClsAcNew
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
        ''' Returns the parameter value, or "" when the database returns NULL. When CmmEnd leaves a
        ''' zero result it returns Nothing, because the function is then never assigned.
        ''' </summary>
        Public Function GetSysPara(ByRef cnndata As SqlClient.SqlConnection) As String

            Dim iRet As Integer
            CmmStar(cnndata, "GetSysPara")
            With CmmData.Parameters
                .Add("@sysPara", SqlDbType.VarChar).Value = m_sSysPara
                ' The output is sized at 255, so at most 255 characters of the value come back.
                .Add("@sysValue", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output

                ' Outputs are read after CmmEnd because ADO.NET fills output parameters only once
                ' the command has executed.
                CmmEnd(iRet, 1, 0)

                ' IIf evaluates both branches, which here only reads Value twice. Its Object
                ' result is converted to String on assignment.
                If iRet Then GetSysPara = IIf(IsDBNull(.Item("@SysValue").Value), "", .Item("@SysValue").Value)
            End With

        End Function

    End Class
    ''' <summary>
    ''' Takes no inputs and returns the table from GetSearchPara.
    ''' </summary>
    Public Class Cls_GetSearchPara : Inherits ClsAcNec
        '获取搜索默认选择列
        Function GetSearchPara(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetSearchPara")
            CmmEnd(GetSearchPara, 1, 0, 999)

        End Function

    End Class
    Public Class Cls_GetCatalog : Inherits ClsAcNec

        Function GetCatalog(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getcatalog")
            CmmEnd(GetCatalog, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Takes no inputs and returns the gethistory table.
    ''' </summary>
    Public Class Cls_GetHistory : Inherits ClsAcNec

        Function GetHistory(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "gethistory")
            CmmEnd(GetHistory, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Takes no inputs and returns the GetMj table.
    ''' </summary>
    Public Class Cls_GetMj : Inherits ClsAcNex

        Function GetMj(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetMj")
            CmmEnd(GetMj, 1, 0, 999)
        End Function
    End Class
    ''' <summary>
    ''' Looks up a name for MjID through an output parameter.
    ''' </summary>
    Public Class Cls_GetMjName : Inherits ClsAcNex
        Private m_sMjName As String
        Private m_iMjID As Integer
        Public Property MjName() As String
            Get
                Return m_sMjName
            End Get
            Set(ByVal Value As String)
                m_sMjName = Value
            End Set
        End Property
        Public Property MjID() As Integer
            Get
                Return m_iMjID
            End Get
            Set(ByVal Value As Integer)
                m_iMjID = Value
            End Set
        End Property
        Function GetMjName(ByRef cnndata As SqlClient.SqlConnection) As String

            Dim iRet As Integer
            CmmStar(cnndata, "GetMjName")
            With CmmData.Parameters
                .Add("@MjID", SqlDbType.Int).Value = m_iMjID
                .Add("@MjName", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output

                CmmEnd(iRet, 1, 0)

                If iRet Then GetMjName = .Item("@MjName").Value
            End With
        End Function
    End Class

    ''' <summary>
    ''' Sends Sequence as SmallInt to getpapers and returns the table.
    ''' </summary>
    Public Class Cls_GetPapers : Inherits ClsAcNec

        Private m_iSequence As Short
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Function GetPapers(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getpapers")
            CmmData.Parameters.Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
            CmmEnd(GetPapers, 1, 0, 999)
        End Function
    End Class
    Public Class Cls_GetPath : Inherits ClsAcNex

        ''' <summary>
        ''' Protected rather than Private, so a derived class can set the CID without going through
        ''' the property.
        ''' </summary>
        Protected m_iCID As Long
        Public Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Function GetPath(ByRef cnndata As SqlClient.SqlConnection) As String
            Dim iRet As Integer
            CmmStar(cnndata, "getpath")
            With CmmData.Parameters
                .Add("@CID", SqlDbType.BigInt).Value = m_iCID
                .Add("@Path", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output
                CmmEnd(iRet, 1, 0)
                If iRet Then GetPath = .Item("@Path").Value

                ' A zero result from CmmEnd leaves the return Nothing; this line turns that into
                ' "", so callers always get a string back.
                If GetPath Is Nothing Then GetPath = ""
            End With
        End Function

    End Class
    ''' <summary>
    ''' Takes no inputs and returns the getQZH table.
    ''' </summary>
    Public Class Cls_GetQZH : Inherits ClsAcNex

        Function GetQZH(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getQZH")
            CmmEnd(GetQZH, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Sends St as SmallInt and FLH as VarChar to GetFLH.
    ''' </summary>
    Public Class Cls_GetFLH : Inherits ClsAcNex

        Private m_iSt As Short
        Private m_sFLH As String
        Property St() As Short
            Get
                Return m_iSt
            End Get
            Set(ByVal Value As Short)
                m_iSt = Value
            End Set
        End Property

        Property FLH() As String
            Get
                Return m_sFLH
            End Get
            Set(ByVal Value As String)
                m_sFLH = Value
            End Set
        End Property

        Function GetFLH(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetFLH")
            CmmData.Parameters.Add("@St", SqlDbType.SmallInt).Value = m_iSt
            CmmData.Parameters.Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
            ' CmmEnd gets 1, 1, 999 here, the only wrapper in this module that passes that
            ' combination.
            CmmEnd(GetFLH, 1, 1, 999)
        End Function

    End Class
    ''' <summary>
    ''' Takes no inputs; the Integer result is whatever CmmEnd leaves in the return variable.
    ''' </summary>
    Public Class Cls_GetRo : Inherits ClsAcNex

        Function GetRo(ByRef cnndata As SqlClient.SqlConnection) As Integer
            CmmStar(cnndata, "GetRo")
            CmmEnd(GetRo, 1, 0)
        End Function

    End Class
    Public Class Cls_GetFindMj : Inherits ClsAcNew

        Function GetFindMj(ByRef cnndata As SqlClient.SqlConnection) As Integer
            CmmStar(cnndata, "GetFindMj")
            CmmData.Parameters.Add("@Pw", SqlDbType.TinyInt).Direction = ParameterDirection.Output
            CmmEnd(GetFindMj, 1, 0)
            ' This overwrites whatever CmmEnd left in the return variable, even when that was
            ' zero, so a completed call returns the @Pw output.
            GetFindMj = CmmData.Parameters("@Pw").Value
        End Function

    End Class
    ''' <summary>
    ''' Sends LPID to GetLPurpose and returns the table.
    ''' </summary>
    Public Class Cls_GetLPurpose : Inherits ClsAcNew
        Private m_iLPID As Short
        Property LPID() As Short
            Get
                Return m_iLPID
            End Get
            Set(ByVal Value As Short)
                m_iLPID = Value
            End Set
        End Property
        Function GetLPurpose(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetLPurpose")
            ' TinyInt holds 0 to 255, so LPID must stay in that range even though the property is
            ' a Short.
            CmmData.Parameters.Add("@LPID", SqlDbType.TinyInt).Value = m_iLPID
            CmmEnd(GetLPurpose, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends a StartTime and EndTime range to GetLPETotal.
    ''' </summary>
    Public Class Cls_GetLPETotal : Inherits ClsAcNew
        ''' <summary>
        ''' Both dates must be set. An unset Date is 0001-01-01, below the 1753 start of SQL
        ''' Server's datetime type, so it cannot be sent as SqlDbType.DateTime.
        ''' Cls_GetUserProcessing, by contrast, fills in unset dates itself.
        ''' </summary>
        Private m_dStartTime As Date
        Private m_dEndTime As Date
        Property StartTime() As Date
            Get
                Return m_dStartTime
            End Get
            Set(ByVal Value As Date)
                m_dStartTime = Value
            End Set
        End Property

        Property EndTime() As Date
            Get
                Return m_dEndTime
            End Get
            Set(ByVal Value As Date)
                m_dEndTime = Value
            End Set
        End Property

        Function GetLPETotal(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetLPETotal")
            CmmData.Parameters.Add("@StartTime", SqlDbType.DateTime).Value = m_dStartTime
            CmmData.Parameters.Add("@EndTime", SqlDbType.DateTime).Value = m_dEndTime
            CmmEnd(GetLPETotal, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends LEID to GetLEffect and returns the table.
    ''' </summary>
    Public Class Cls_GetLEffect : Inherits ClsAcNew
        Private m_iLEID As Short
        Property LEID() As Short
            Get
                Return m_iLEID
            End Get
            Set(ByVal Value As Short)
                m_iLEID = Value
            End Set
        End Property
        Function GetLEffect(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetLEffect")
            ' Same TinyInt range rule as LPID: the value must lie between 0 and 255.
            CmmData.Parameters.Add("@LEID", SqlDbType.TinyInt).Value = m_iLEID
            CmmEnd(GetLEffect, 1, 0)
        End Function

    End Class
    ''' <summary>
    ''' Sends Para as SmallInt and PMID as Int to GetProcessModel.
    ''' </summary>
    Public Class Cls_GetProcessModel : Inherits ClsAcNew
        Private m_iPara As Short
        Private m_iPMID As Integer

        Property Para() As Short
            Get
                Return m_iPara
            End Get
            Set(ByVal Value As Short)
                m_iPara = Value
            End Set
        End Property
        Property PMID() As Integer
            Get
                Return m_iPMID
            End Get
            Set(ByVal Value As Integer)
                m_iPMID = Value
            End Set
        End Property
        Function GetProcessModel(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetProcessModel")
            CmmData.Parameters.Add("@Para", SqlDbType.SmallInt).Value = m_iPara
            CmmData.Parameters.Add("@PMID", SqlDbType.Int).Value = m_iPMID
            CmmEnd(GetProcessModel, 1, 0)
        End Function


    End Class
    ''' <summary>
    ''' Sends PMMID and PMID to GetProcessMMailto; unset ids go out as 0.
    ''' </summary>
    Public Class Cls_GetProcessMMailto : Inherits ClsAcNew
        Private m_iPMMID As Integer
        Private m_iPMID As Integer
        Property PMMID() As Integer
            Get
                Return m_iPMMID
            End Get
            Set(ByVal Value As Integer)
                m_iPMMID = Value
            End Set
        End Property
        Property PMID() As Integer
            Get
                Return m_iPMID
            End Get
            Set(ByVal Value As Integer)
                m_iPMID = Value
            End Set
        End Property

        Function GetProcessMMailto(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetProcessMMailto")
            CmmData.Parameters.Add("@PMMID", SqlDbType.Int).Value = m_iPMMID
            CmmData.Parameters.Add("@PMID", SqlDbType.Int).Value = m_iPMID
            CmmEnd(GetProcessMMailto, 1, 0)
        End Function


    End Class
    ''' <summary>
    ''' Sends Batch and Sequence to GetProcessTrace. Both are Int here, while Cls_GetMail_Attach
    ''' sends parameters of the same names as SmallInt.
    ''' </summary>
    Public Class Cls_GetProcessTrace : Inherits ClsAcNec
        Private m_iBatch As Integer
        Private m_iSequence As Integer

        Property Batch() As Integer
            Get
                Return m_iBatch
            End Get
            Set(ByVal Value As Integer)
                m_iBatch = Value
            End Set
        End Property

        Property Sequence() As Integer
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Integer)
                m_iSequence = Value
            End Set
        End Property
        Function GetProcessTrace(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetProcessTrace")
            CmmData.Parameters.Add("@Batch", SqlDbType.Int).Value = m_iBatch
            CmmData.Parameters.Add("@Sequence", SqlDbType.Int).Value = m_iSequence
            CmmEnd(GetProcessTrace, 1, 0, 999)
        End Function


    End Class
    Public Class Cls_GetKind : Inherits ClsAcNex
        Private m_iCID As Long
        Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Function GetKind(ByRef cnndata As SqlClient.SqlConnection) As Integer
            CmmStar(cnndata, "GetKind")
            With CmmData.Parameters
                .Add("@CID", SqlDbType.BigInt).Value = m_iCID
                .Add("@Kind", SqlDbType.TinyInt).Direction = ParameterDirection.Output
                CmmEnd(GetKind, 1, 0)
                ' Replaces the result CmmEnd left with the @Kind output, without checking that
                ' result first.
                GetKind = .Item("@Kind").Value
            End With
        End Function


    End Class
    ''' <summary>
    ''' Sends CID to GetProcessing and returns the table.
    ''' </summary>
    Public Class Cls_GetProcessing : Inherits ClsAcNex
        Private m_iCID As Long
        Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Function GetProcessing(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetProcessing")
            ' A CID of 0 is sent as SQL NULL, so 0 itself can never reach the procedure. Example:
            ' CID 0 sends NULL, and CID 42 sends 42.
            CmmData.Parameters.Add("@CID", SqlDbType.BigInt).Value = IIf(m_iCID = 0, DBNull.Value, m_iCID)
            CmmEnd(GetProcessing, 1, 0, 999)
        End Function


    End Class
    Public Class Cls_GetState : Inherits ClsAcNex
        Private m_iCID As Long
        Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Function GetState(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetState")
            CmmData.Parameters.Add("@ID", SqlDbType.BigInt).Value = m_iCID
            CmmEnd(GetState, 1, 0, 999)
        End Function


    End Class
    Public Class Cls_GetSuffix : Inherits ClsAcNex
        Private m_iCID As Long
        Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Function GetSuffix(ByRef cnndata As SqlClient.SqlConnection) As String
            Dim iRet As Integer
            CmmStar(cnndata, "getsuffix")
            With CmmData.Parameters
                .Add("@CID", SqlDbType.BigInt).Value = m_iCID
                .Add("@Suffix", SqlDbType.VarChar, 50).Direction = ParameterDirection.Output

                CmmEnd(iRet, 1, 0)
                ' On a zero CmmEnd result the function is never assigned and returns Nothing.
                If iRet Then GetSuffix = .Item("@Suffix").Value
            End With
        End Function


    End Class
    ''' <summary>
    ''' Takes no inputs and returns the getgoodsin table.
    ''' </summary>
    Public Class Cls_GetGoodsIn : Inherits ClsAcNec

        Function GetGoodsIn(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getgoodsin")
            CmmEnd(GetGoodsIn, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Takes no inputs and returns the getgoodsout table.
    ''' </summary>
    Public Class Cls_GetGoodsOut : Inherits ClsAcNec

        Function GetGoodsOut(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getgoodsout")
            CmmEnd(GetGoodsOut, 1, 0, 999)
        End Function


    End Class
    ''' <summary>
    ''' Takes no inputs and returns the GetGoodsMaxMin table.
    ''' </summary>
    Public Class Cls_GetGoodsMaxMin : Inherits ClsAcNec

        Function GetGoodsMaxMin(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetGoodsMaxMin")
            CmmEnd(GetGoodsMaxMin, 1, 0, 999)
        End Function


    End Class
    ''' <summary>
    ''' Fetches three names through output parameters and keeps them in read-only properties.
    ''' </summary>
    Public Class Cls_GetServerAndDB : Inherits ClsAcNex
        Private m_sRemServerName As String
        Private m_sServerName As String
        Private m_sDatabaseName As String


        Public ReadOnly Property RemServerName() As String
            Get
                Return m_sRemServerName
            End Get
        End Property

        Public ReadOnly Property ServerName() As String
            Get
                Return m_sServerName
            End Get
        End Property

        Public ReadOnly Property DatabaseName() As String
            Get
                Return m_sDatabaseName
            End Get
        End Property
        ''' <summary>
        ''' Returns CmmEnd's integer result. The three properties are refreshed only when it is
        ''' nonzero; otherwise they keep values from an earlier call, or Nothing.
        ''' </summary>
        Function GetServerAndDB(ByRef cnndata As SqlClient.SqlConnection) As Integer

            CmmStar(cnndata, "GetServerAndDB")
            With CmmData.Parameters
                ' Each output is sized at 20 characters, so longer names come back cut to 20.
                .Add("@RemServerName", SqlDbType.VarChar, 20).Direction = ParameterDirection.Output
                .Add("@ServerName", SqlDbType.VarChar, 20).Direction = ParameterDirection.Output
                .Add("@DatabaseName", SqlDbType.VarChar, 20).Direction = ParameterDirection.Output
                CmmEnd(GetServerAndDB, 1, 0)
                If GetServerAndDB Then
                    m_sRemServerName = .Item("@RemServerName").Value
                    m_sServerName = .Item("@ServerName").Value
                    m_sDatabaseName = .Item("@DatabaseName").Value
                End If
            End With
        End Function

    End Class
    ''' <summary>
    ''' Sends rptCID and Tag to GetRpt and returns the table.
    ''' </summary>
    Public Class Cls_GetRpt : Inherits ClsAcNec
        'getrpt
        Private m_iRPTCID As Integer
        Private m_sTag As String


        Property rptCID() As Integer
            Get
                Return m_iRPTCID
            End Get
            Set(ByVal Value As Integer)
                m_iRPTCID = Value
            End Set
        End Property

        Property Tag() As String
            Get
                Return m_sTag
            End Get
            Set(ByVal Value As String)
                m_sTag = Value
            End Set
        End Property

        Function GetRpt(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetRpt")
            ' rptCID goes out under the name @IDx.
            CmmData.Parameters.Add("@IDx", SqlDbType.Int).Value = m_iRPTCID
            CmmData.Parameters.Add("@Tag", SqlDbType.VarChar).Value = m_sTag
            CmmEnd(GetRpt, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Sends GroupUid to GetGroupMembers and returns the table.
    ''' </summary>
    Public Class Cls_GetGroupMembers : Inherits ClsAcNew
        Private m_iGroupUid As Integer
        Property GroupUid() As Integer
            Get
                Return m_iGroupUid
            End Get
            Set(ByVal Value As Integer)
                m_iGroupUid = Value
            End Set
        End Property
        Function GetGroupMembers(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetGroupMembers")
            CmmData.Parameters.Add("@GroupUid", SqlDbType.Int).Value = m_iGroupUid
            CmmEnd(GetGroupMembers, 1, 0)
        End Function

    End Class
    ''' <summary>
    ''' Sends Batch and Sequence as SmallInt to GetMail_Attach.
    ''' </summary>
    Public Class Cls_GetMail_Attach : Inherits ClsAcNec
        Private m_iBatch As Short
        Private m_iSequence As Short

        Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property

        Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Function GetMail_Attach(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetMail_Attach")
            With CmmData.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
            End With
            CmmEnd(GetMail_Attach, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Sends Batch to getmailto and returns the table.
    ''' </summary>
    Public Class Cls_GetMailTo : Inherits ClsAcNec
        Private m_iBatch As Short
        Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property
        Function GetMailTo(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "getmailto")
            ' A Batch of 0 is sent as SQL NULL, so an unset Batch and an explicit 0 look the same
            ' to the procedure.
            CmmData.Parameters.Add("@Batch", SqlDbType.SmallInt).Value = IIf(m_iBatch = 0, DBNull.Value, m_iBatch)
            CmmEnd(GetMailTo, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Sends CUID and State to GetMailAgent and returns the table.
    ''' </summary>
    Public Class Cls_GetMailAgent : Inherits ClsAcNew
        Private m_iCUID As Integer
        Private m_iState As Short

        Property CUID() As Integer
            Get
                Return m_iCUID
            End Get
            Set(ByVal Value As Integer)
                m_iCUID = Value
            End Set
        End Property

        Property State() As Short
            Get
                Return m_iState
            End Get
            Set(ByVal Value As Short)
                m_iState = Value
            End Set
        End Property
        ''' <summary>
        ''' Takes the connection ByVal, like GetFileCID, so a reassignment of cnndata does not reach
        ''' the caller.
        ''' </summary>
        Function GetMailAgent(ByVal cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetMailAgent")
            With CmmData.Parameters
                .Add("@CUID", SqlDbType.Int).Value = m_iCUID
                .Add("@State", SqlDbType.SmallInt).Value = m_iState
            End With
            CmmEnd(GetMailAgent, 1, 0)
        End Function

    End Class
    ''' <summary>
    ''' Calls getdaybook with no parameters; NotMail is carried only by changing m_sPassword.
    ''' </summary>
    Public Class Cls_GetDaybook : Inherits ClsAcNec
        Private m_sNotMail As String
        Property NotMail() As String
            Get
                Return m_sNotMail
            End Get
            Set(ByVal Value As String)
                m_sNotMail = Value
            End Set
        End Property
        Function GetDayBook(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            ' When NotMail is non-empty, m_sPassword becomes Password followed by ",###" and
            ' NotMail; for example, NotMail "x" appends ",###x". This is set before CmmStar and
            ' CmmEnd run, and m_sPassword keeps the changed value after the call. An empty or
            ' Nothing NotMail leaves m_sPassword as it was.
            If m_sNotMail <> "" Then m_sPassword = Password & ",###" & m_sNotMail

            CmmStar(cnndata, "getdaybook")

            CmmEnd(GetDayBook, 1, 0, 999)
        End Function

    End Class

    ''' <summary>
    ''' Takes no inputs and returns the GetFilelist table.
    ''' </summary>
    Public Class Cls_GetFileList : Inherits ClsAcNec

        Function GetFileList(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetFilelist")
            CmmEnd(GetFileList, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Takes no inputs and returns the getfile table.
    ''' </summary>
    Public Class Cls_GetFile : Inherits ClsAcNec

        Function GetFile(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "getfile")
            CmmEnd(GetFile, 1, 0, 999)
        End Function
    End Class
    ''' <summary>
    ''' Takes no inputs and returns the getfile_ext table.
    ''' </summary>
    Public Class Cls_GetFile_Ext : Inherits ClsAcNec

        Function GetFile_ext(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "getfile_ext")
            CmmEnd(GetFile_ext, 1, 0, 999)
        End Function
    End Class
    ''' <summary>
    ''' Sends Sequence as SmallInt to getfile_ext_No and returns the table.
    ''' </summary>
    Public Class Cls_GetFile_Ext_No : Inherits ClsAcNec
        Private m_iSequence As Short
        Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Function GetFile_Ext_No(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "getfile_ext_No")
            CmmData.Parameters.Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
            CmmEnd(GetFile_Ext_No, 1, 0, 999)
        End Function
    End Class
    ''' <summary>
    ''' Sends CID to GetRelaSele and returns the table.
    ''' </summary>
    Public Class Cls_GetRelaSele : Inherits ClsAcNex
        Private m_iCID As Long
        Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property

        Function GetRelaSele(ByRef cnndata As SqlClient.SqlConnection) As DataTable


            CmmStar(cnndata, "GetRelaSele")
            CmmData.Parameters.Add("@CID", SqlDbType.BigInt).Value = m_iCID
            CmmEnd(GetRelaSele, 1, 0, 999)


        End Function
    End Class
    ''' <summary>
    ''' Sends CID to GetRelaInfo and returns the table.
    ''' </summary>
    Public Class Cls_GetRelaInfo : Inherits ClsAcNex
        Private m_iCID As Long
        Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Function GetRelaInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetRelaInfo")
            CmmData.Parameters.Add("@CID", SqlDbType.BigInt).Value = m_iCID
            CmmEnd(GetRelaInfo, 1, 0, 999)

        End Function
    End Class
    ''' <summary>
    ''' Sends ID to getorgcategory, with Ver carried through m_sPassword.
    ''' </summary>
    Public Class Cls_GetOrgCategory : Inherits ClsAcNew
        Private m_iID As Integer
        ''' <summary>
        ''' Defaults to "NETWEB", so every call appends it to m_sPassword unless Ver is set to "".
        ''' </summary>
        Private m_sVer As String = "NETWEB"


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
        Function GetOrgCategory(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            ' Same scheme as Cls_GetDaybook: with the default Ver, m_sPassword becomes Password &
            ' ",###NETWEB".
            If m_sVer <> "" Then m_sPassword = Password & ",###" & m_sVer

            CmmStar(cnndata, "getorgcategory")
            ' An ID of 0, the default, is sent as SQL NULL; any other id is sent as it is.
            CmmData.Parameters.Add("@ID", SqlDbType.Int).Value = IIf(m_iID = 0, DBNull.Value, m_iID)
            CmmEnd(GetOrgCategory, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends SheQuName to GetSheQu and returns the table.
    ''' </summary>
    Public Class Cls_GetSheQu : Inherits ClsAcNex

        Private m_sSheQuName As String
        Property SheQuName() As String
            Get
                Return m_sSheQuName
            End Get
            Set(ByVal Value As String)
                m_sSheQuName = Value
            End Set
        End Property

        Function GetSheQu(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetSheQu")
            CmmData.Parameters.Add("@SheQuName", SqlDbType.VarChar).Value = m_sSheQuName
            CmmEnd(GetSheQu, 1, 0, 999)
        End Function
    End Class
    ''' <summary>
    ''' Sends CID to getupcategoryid and returns the table.
    ''' </summary>
    Public Class Cls_GetUpCategoryID : Inherits ClsAcNex
        Private m_iCID As Long
        Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Function GetUpCategoryID(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "getupcategoryid")
            CmmData.Parameters.Add("@CID", SqlDbType.BigInt).Value = m_iCID
            CmmEnd(GetUpCategoryID, 1, 0, 999)

        End Function

    End Class
    ''' <summary>
    ''' Takes no inputs and returns the GetCIDRight table.
    ''' </summary>
    Public Class Cls_GetCIDRight : Inherits ClsAcNec
        Function GetCIDRight(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetCIDRight")
            CmmEnd(GetCIDRight, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Fetches a right code and an owner for an id, then answers permission questions from them
    ''' with bit tests.
    ''' </summary>
    Public Class Cls_GetRight : Inherits ClsAcNew
        Private m_iID As Integer
        Private m_iRightCode As Integer
        Private m_iOwner As Integer
        Function GetRight(ByRef cnndata As SqlClient.SqlConnection) As Integer

            CmmStar(cnndata, "GetRight")
            With CmmData.Parameters
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@RightCode", SqlDbType.Int).Direction = ParameterDirection.Output
                .Add("@Owner", SqlDbType.Int).Direction = ParameterDirection.Output
                CmmEnd(GetRight, 1, 0)
                If GetRight Then

                    m_iRightCode = .Item("@RightCode").Value
                    m_iOwner = .Item("@Owner").Value
                End If
            End With
        End Function

        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property

        Public ReadOnly Property RightCode() As Integer
            Get
                Return m_iRightCode
            End Get
        End Property
        Public ReadOnly Property Owner() As Integer
            Get
                Return m_iOwner
            End Get
        End Property
        '文件管理员
        Public ReadOnly Property isLeiXinManger() As Boolean
            Get
                ' Tests bit 2048 alone; the owner plays no part.
                isLeiXinManger = (m_iRightCode And 2048) <> 0
            End Get
        End Property

        Public ReadOnly Property CanWrite() As Boolean
            Get
                ' Comparisons bind tighter than And, and And tighter than Or, so this is
                ' ((RightCode And 64 And ownerMatch) Or (RightCode And 256)) <> 0. Here ownerMatch
                ' converts to -1 when True and 0 when False. So RightCode 64 passes only when
                ' Owner equals OperationUid, while RightCode 256 passes for anyone.
                CanWrite = _
                    (m_iRightCode And _
                    64 And (m_iOwner = OperationUid) Or m_iRightCode And _
                    256) _
                    <> 0
            End Get
        End Property

        Public ReadOnly Property CanReadFile() As Boolean
            Get
                ' Same shape as CanWrite, with bits 2 and 8. RightCode 2 grants reading only when
                ' Owner equals OperationUid, RightCode 8 grants it to anyone, and 10 passes either
                ' way.
                CanReadFile = _
                    (m_iRightCode And _
                    2 And (m_iOwner = OperationUid) Or m_iRightCode And _
                    8) _
                    <> 0
            End Get
        End Property

        Public ReadOnly Property CanNewFile() As Boolean
            Get
                ' Bit 16 counts only when Owner equals OperationUid, and bit 32 counts for anyone;
                ' RightCode 48 passes regardless of owner.
                CanNewFile = (m_iRightCode And _
                16 And (m_iOwner = OperationUid) Or m_iRightCode And 32) <> 0
            End Get
        End Property

        Public ReadOnly Property CanReadCatalog() As Boolean
            Get
                ' Bit 1 counts only for the owner, bit 4 for anyone. For example, RightCode 1 with
                ' a different owner gives (1 And 1 And 0) Or (1 And 4) = 0, so the result is
                ' False.
                CanReadCatalog = (m_iRightCode And _
                 1 And (m_iOwner = OperationUid) Or m_iRightCode And 4) <> 0
            End Get
        End Property
        Public ReadOnly Property CanDelFile() As Boolean
            Get
                ' Bit 128 counts only when Owner equals OperationUid, bit 512 for anyone.
                CanDelFile = (m_iRightCode And 128 And (m_iOwner = OperationUid) Or m_iRightCode And 512) <> 0
            End Get
        End Property

        Public ReadOnly Property CanBorrow() As Boolean
            Get
                ' Tests bit 1024 alone, with no owner check.
                CanBorrow = (m_iRightCode And 1024) <> 0
            End Get
        End Property

        Public ReadOnly Property CanOtherFieldRead() As Boolean
            Get
                ' CanOtherFieldWrite is True, which is -1 as an integer, whenever bit 16384 is
                ' set, so that bit also grants reading. Otherwise bit 8192 decides.
                CanOtherFieldRead = ((m_iRightCode And 8192) Or CanOtherFieldWrite) <> 0
            End Get
        End Property

        Public ReadOnly Property CanOtherFieldWrite() As Boolean
            Get
                ' Tests bit 16384 alone, with no owner check.
                CanOtherFieldWrite = (m_iRightCode And 16384) <> 0
            End Get
        End Property


    End Class
    Public Class Cls_GetCaAdmin : Inherits ClsAcNex


        Private m_iCID As Long
        Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Function GetCaAdmin(ByRef cnndata As SqlClient.SqlConnection) As String
            Dim iRet As Integer

            CmmStar(cnndata, "GetCaAdmin")
            CmmData.Parameters.Add("@CID", SqlDbType.BigInt).Value = m_iCID
            CmmData.Parameters.Add("@CaAdmin", SqlDbType.VarChar, 50).Direction = ParameterDirection.Output
            CmmEnd(iRet, 1, 0)
            ' Nothing is returned when CmmEnd's result is zero.
            If iRet Then GetCaAdmin = CmmData.Parameters("@CaAdmin").Value


        End Function

    End Class
    ''' <summary>
    ''' Sends a UID to GetRegUserInfo, a procedure whose name differs from the class name.
    ''' </summary>
    Public Class Cls_GetRegUser : Inherits ClsAcNew


        Private m_iUID As Integer

        Public Property UID() As Integer
            Get
                Return m_iUID
            End Get
            Set(ByVal Value As Integer)
                m_iUID = Value
            End Set
        End Property

        Function GetRegUser(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetRegUserInfo")
            ' Runs after CmmStar but before the parameter is added. An unset UID of 0 is replaced
            ' by OperationUid and stored back in the field, so later calls on the same instance
            ' keep that user even if OperationUid changes.
            If m_iUID = 0 Then m_iUID = OperationUid
            CmmData.Parameters.Add("@UID", SqlDbType.Int).Value = m_iUID

            CmmEnd(GetRegUser, 1, 0)
        End Function


    End Class
    ''' <summary>
    ''' Sends ID and RightCode to GetUserRight, and keeps the Isrole, SlMj, owner and right code
    ''' values in the instance.
    ''' </summary>
    Public Class Cls_GetUserRight : Inherits ClsAcNew
        Private m_iID As Integer
        Private m_iIsrole As Short
        Private m_iSlMj As Short
        Private m_iOwner As Integer
        Private m_iRightCode As Integer

        ''' <summary>
        ''' Returns CmmEnd's integer result; the four fields are refreshed only when it is nonzero.
        ''' </summary>
        Function GetUserRight(ByRef cnndata As SqlClient.SqlConnection) As Integer


            CmmStar(cnndata, "GetUserRight")
            With CmmData.Parameters
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@Isrole", SqlDbType.SmallInt).Direction = ParameterDirection.Output
                .Add("@SlMj", SqlDbType.SmallInt).Direction = ParameterDirection.Output
                .Add("@Owner", SqlDbType.Int).Direction = ParameterDirection.Output
                ' Unlike the three outputs above, @RightCode keeps the default input direction and
                ' carries the current RightCode property value into the call.
                .Add("@RightCode", SqlDbType.Int).Value = m_iRightCode

                CmmEnd(GetUserRight, 1, 0)
                If GetUserRight Then
                    m_iIsrole = .Item("@Isrole").Value
                    m_iSlMj = .Item("@SlMj").Value
                    m_iOwner = .Item("@Owner").Value
                    m_iRightCode = .Item("@RightCode").Value
                End If
            End With

        End Function

        Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        ReadOnly Property Isrole() As Short
            Get
                Return m_iIsrole
            End Get
        End Property

        ReadOnly Property SlMj() As Short
            Get
                Return m_iSlMj
            End Get
        End Property

        ReadOnly Property Owner() As Integer
            Get
                Return m_iOwner
            End Get
        End Property

        Property RightCode() As Integer
            Get
                Return m_iRightCode
            End Get
            Set(ByVal Value As Integer)
                m_iRightCode = Value
            End Set
        End Property


    End Class
    ''' <summary>
    ''' Sends UID to GetUserAllRight and returns the table.
    ''' </summary>
    Public Class Cls_GetUserAllRight : Inherits ClsAcNew
        Private i_UID As Integer
        Property UID() As Integer
            Get
                Return i_UID
            End Get
            Set(ByVal Value As Integer)
                i_UID = Value
            End Set
        End Property

        Function GetUserAllRight(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetUserAllRight")
            CmmData.Parameters.Add("@UID", SqlDbType.Int).Value = i_UID
            CmmEnd(GetUserAllRight, 1, 0)

        End Function

    End Class
    ''' <summary>
    ''' Sends Mode and Name to GetUsers and returns the table.
    ''' </summary>
    Public Class Cls_GetUsers : Inherits ClsAcNew
        Private m_iMode As Integer
        Private m_sName As String

        Public Property Mode() As Integer
            Get
                Return m_iMode
            End Get
            Set(ByVal Value As Integer)
                m_iMode = Value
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

        Function GetUsers(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetUsers")
            CmmData.Parameters.Add("@Mode", SqlDbType.Int).Value = m_iMode
            CmmData.Parameters.Add("@Name", SqlDbType.VarChar).Value = m_sName
            ' CmmEnd gets 1, 1, as in Cls_GetServers.
            CmmEnd(GetUsers, 1, 1)


        End Function

    End Class
    ''' <summary>
    ''' Looks up the user name and UserCName for a user id through two outputs.
    ''' </summary>
    Public Class Cls_GetUserName : Inherits ClsAcNex
        Private m_iOperationUId As Integer
        Public Property OperationUid() As Integer
            Get
                Return m_iOperationUId
            End Get
            Set(ByVal Value As Integer)
                m_iOperationUId = Value
            End Set
        End Property


        Private m_sUserName As String
        Private m_sUserCName As String


        Public ReadOnly Property UserName() As String
            Get
                Return m_sUserName
            End Get
        End Property
        Public ReadOnly Property UserCName() As String
            Get
                Return m_sUserCName
            End Get
        End Property
        Function GetUserName(ByRef cnndata As SqlClient.SqlConnection) As Integer
            CmmStar(cnndata, "GetUserName")
            With CmmData.Parameters
                .Add("@UserID", SqlDbType.Int).Value = OperationUid
                .Add("@UserName", SqlDbType.VarChar, 50).Direction = ParameterDirection.Output
                .Add("@UserCName", SqlDbType.VarChar, 50).Direction = ParameterDirection.Output
                CmmEnd(GetUserName, 1, 0)
                ' Both names are refreshed only when CmmEnd's result is nonzero, and a NULL from
                ' the database is stored as "".
                If GetUserName Then
                    m_sUserName = IIf(IsDBNull(.Item("@UserName").Value), "", .Item("@UserName").Value)
                    m_sUserCName = IIf(IsDBNull(.Item("@UserCName").Value), "", .Item("@UserCName").Value)
                End If
            End With
        End Function


    End Class
    ''' <summary>
    ''' Sends UserName to GetUID and returns the table.
    ''' </summary>
    Public Class Cls_GetUID : Inherits ClsAcNew
        Private m_sUserName As String

        Public Property UserName() As String
            Get
                Return m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property

        Function GetUID(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetUID")
            CmmData.Parameters.Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
            CmmEnd(GetUID, 1, 0)
        End Function

    End Class
    ''' <summary>
    ''' Calls getusermm and, besides returning the table, turns the first row's Pslwd bytes into the
    ''' Psw string.
    ''' </summary>
    Public Class Cls_GetUserMM : Inherits ClsAcNex
        Private m_sUserName As String
        Private m_sPara1 As String
        Private m_sPara2 As String
        Private m_Psw As String
        Public ReadOnly Property Psw() As String
            Get
                Return m_Psw
            End Get
        End Property

        ''' <summary>
        ''' The table is returned unchanged; Psw is filled as a side result.
        ''' </summary>
        Function GetUserMM(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getusermm")
            With CmmData.Parameters
                .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                .Add("@Para1", SqlDbType.VarChar).Value = m_sPara1
                .Add("@Para2", SqlDbType.VarChar).Value = m_sPara2
            End With
            CmmEnd(GetUserMM, 1, 0, 999)
            ' The Nothing and row-count checks keep an empty result from throwing, and in either
            ' case Psw keeps its earlier value.
            If Not GetUserMM Is Nothing Then
                If GetUserMM.Rows.Count > 0 Then


                    Dim bArray As Byte()
                    ' Only the first row is read, and its Pslwd column has to hold a byte array
                    ' for this assignment to work.
                    bArray = GetUserMM.Rows(0)("Pslwd")
                    Dim strValue As New StringBuilder

                    Dim i As Short
                    For i = 0 To bArray.Length - 1
                        ' Chr maps each byte to one character by its code, so bytes 72 and 105
                        ' give "Hi". Codes above 127 go through the system ANSI code page.
                        strValue.Append(Chr(bArray(i)))
                    Next
                    m_Psw = strValue.ToString

                End If
            End If


        End Function

        Public Property UserName() As String
            Get
                Return m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property
        Public Property Para1() As String
            Get
                Return m_sPara1
            End Get
            Set(ByVal Value As String)
                m_sPara1 = Value
            End Set
        End Property
        Public Property Para2() As String
            Get
                Return m_sPara2
            End Get
            Set(ByVal Value As String)
                m_sPara2 = Value
            End Set
        End Property


    End Class

    ''' <summary>
    ''' Takes no inputs and returns the getborrow table.
    ''' </summary>
    Public Class Cls_GetBorrow : Inherits ClsAcNec

        Function GetBorrow(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getborrow")
            CmmEnd(GetBorrow, 1, 0, 999)

        End Function

    End Class
    ''' <summary>
    ''' Calls GetRecycleBinID through either of two methods that send the same parameters and differ
    ''' only in what they return.
    ''' </summary>
    Public Class Cls_GetRecycleBinID : Inherits ClsAcNew
        '_____________ Method and Property
        '输出
        Private m_iRecycleBinID As Integer
        '需要时输入条件
        Private m_sPara As String = ""

        ''' <summary>
        ''' RecycleBinID is writable, but both methods overwrite it with the procedure's output on
        ''' every call.
        ''' </summary>
        Property RecycleBinID() As Integer
            Get
                Return m_iRecycleBinID
            End Get
            Set(ByVal Value As Integer)
                m_iRecycleBinID = Value
            End Set
        End Property

        Property Para() As String
            Get
                Return m_sPara
            End Get
            Set(ByVal Value As String)
                m_sPara = Value
            End Set
        End Property

        '获取回收站的内容
        Function GetRecycleBinTab(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            ' Returns the table and, as a side result, stores the @RecycleBinID output in
            ' RecycleBinID without checking CmmEnd's result.
            CmmStar(cnndata, "GetRecycleBinID")
            With CmmData.Parameters
                .Add("@RecycleBinID", SqlDbType.Int).Direction = ParameterDirection.Output
                .Add("@Para", SqlDbType.VarChar).Value = m_sPara
                CmmEnd(GetRecycleBinTab, 1, 0)
                m_iRecycleBinID = .Item("@RecycleBinID").Value
            End With
        End Function

        '获取回收站的输出
        Function GetRecycleBinID(ByRef cnndata As SqlClient.SqlConnection) As Integer
            ' Returns the @RecycleBinID output instead of the table, replacing whatever CmmEnd
            ' left in the return variable, and also stores it in RecycleBinID.
            CmmStar(cnndata, "GetRecycleBinID")
            With CmmData.Parameters
                .Add("@RecycleBinID", SqlDbType.Int).Direction = ParameterDirection.Output
                .Add("@Para", SqlDbType.VarChar).Value = m_sPara
                CmmEnd(GetRecycleBinID, 1, 0)
                m_iRecycleBinID = .Item("@RecycleBinID").Value
                GetRecycleBinID = .Item("@RecycleBinID").Value
            End With
        End Function


    End Class


    ''' <summary>
    ''' Sends a CIDs string to GetCatalogFromCID and returns the table.
    ''' </summary>
    Public Class Cls_GetCatalogFromCID : Inherits ClsAcNew
        Private m_sCIDs As String
        Property CIDs() As String
            Get
                Return m_sCIDs
            End Get
            Set(ByVal Value As String)
                m_sCIDs = Value
            End Set
        End Property
        Function GetCatalogFromCID(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetCatalogFromCID")
            CmmData.Parameters.Add("@CIDs", SqlDbType.VarChar).Value = m_sCIDs
            CmmEnd(GetCatalogFromCID, 1, 0)
        End Function

    End Class

    ''' <summary>
    ''' Sends a table name, optionally with an image id attached, and an ID to GetFileContent.
    ''' </summary>
    Public Class Cls_GetFileContent : Inherits ClsAcNec
        Private m_sTableName As String
        Private m_iID As Integer
        ''' <summary>
        ''' Defaults to "", so by default nothing is appended to TableName.
        ''' </summary>
        Private m_sImgID As String = ""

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

        Function GetFileContent(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetFileContent")
            With CmmData.Parameters
                ' A non-empty ImgID is appended after ",###". For example, TableName "T" with
                ' ImgID "7" goes out as "T,###7", while with ImgID "" it goes out as "T".
                .Add("@TableName", SqlDbType.VarChar).Value = m_sTableName & IIf(m_sImgID = "", "", ",###" & m_sImgID)
                .Add("@ID", SqlDbType.Int).Value = m_iID
            End With
            CmmEnd(GetFileContent, 1, 0, 999)

        End Function

    End Class
    ''' <summary>
    ''' Sends TableName to getrtffile and returns the table.
    ''' </summary>
    Public Class Cls_GetRtfFile : Inherits ClsAcNec
        Private m_sTableName As String
        Function GetRtfFile(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "getrtffile")
            CmmData.Parameters.Add("@TableName", SqlDbType.VarChar).Value = m_sTableName
            CmmEnd(GetRtfFile, 1, 0, 999)
        End Function
        Public Property TableName() As String
            Get
                Return m_sTableName
            End Get
            Set(ByVal Value As String)
                m_sTableName = Value
            End Set
        End Property

    End Class


    Public Class Cls_GetProp : Inherits ClsAcNex

        Private m_iCID As Long
        Private m_iPara As Short
        Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property

        Property Para() As Short
            Get
                Return m_iPara
            End Get
            Set(ByVal Value As Short)
                m_iPara = Value
            End Set
        End Property
        Function GetProp(ByRef cnndata As SqlClient.SqlConnection) As String
            Dim iRet As Integer

            CmmStar(cnndata, "GetProp")
            With CmmData.Parameters
                .Add("@CID", SqlDbType.BigInt).Value = m_iCID
                .Add("@Para", SqlDbType.SmallInt).Value = m_iPara
                .Add("@Prop", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output
                CmmEnd(iRet, 1, 0)
                ' Nothing is returned when CmmEnd's result is zero.
                If iRet Then GetProp = .Item("@Prop").Value
            End With
        End Function

    End Class
    ''' <summary>
    ''' Sends ID to GetFileVers and returns the table.
    ''' </summary>
    Public Class Cls_GetFileVers : Inherits ClsAcNec

        Private m_iID As Integer
        Function GetFileVers(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetFileVers")
            CmmData.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID
            CmmEnd(GetFileVers, 1, 0, 999)
        End Function
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Sends ZTCID as a string to getZTC.
    ''' </summary>
    Public Class Cls_GetZTC : Inherits ClsAcNex
        Private m_sZTCID As String
        Function GetZTC(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            '_获取专题文件

            CmmStar(cnndata, "getZTC")
            CmmData.Parameters.Add("@ZTCID", SqlDbType.VarChar).Value = m_sZTCID
            ' CmmEnd gets 0, 0, 999 here, where most table calls pass 1, 0, 999.
            CmmEnd(GetZTC, 0, 0, 999)
        End Function
        Public Property ZTCID() As String
            Get
                Return m_sZTCID
            End Get
            Set(ByVal Value As String)
                m_sZTCID = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Takes no inputs and returns the GetBGQX table.
    ''' </summary>
    Public Class Cls_GetBGQX : Inherits ClsAcNex
        Function GetBGQX(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetBGQX")
            CmmEnd(GetBGQX, 1, 0, 999)
        End Function


    End Class
    ''' <summary>
    ''' Takes no inputs and returns the GetSS table.
    ''' </summary>
    Public Class Cls_GetSS : Inherits ClsAcNew


        Function GetSS(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetSS")
            CmmEnd(GetSS, 1, 0)
        End Function


    End Class

    ''' <summary>
    ''' Sends a date range, Para and a keyword to GetUserProcessing, filling in a default range when
    ''' the dates are unset.
    ''' </summary>
    Public Class Cls_GetUserProcessing : Inherits ClsAcNew

        Private m_iStartDate As DateTime
        Private m_iPara As Short
        Private m_iEndDate As DateTime
        ''' <summary>
        ''' Defaults to "", so an unset keyword goes out as an empty string rather than as Nothing.
        ''' </summary>
        Private m_sParaKeyWord As String = ""

        Property StartDate() As DateTime
            Get
                Return m_iStartDate
            End Get
            Set(ByVal Value As DateTime)
                m_iStartDate = Value
            End Set
        End Property

        Property Para() As Short
            Get
                Return m_iPara
            End Get
            Set(ByVal Value As Short)
                m_iPara = Value
            End Set
        End Property

        Property EndDate() As DateTime
            Get
                Return m_iEndDate
            End Get
            Set(ByVal Value As DateTime)
                m_iEndDate = Value
            End Set
        End Property

        Property ParaKeyWord() As String
            Get
                Return m_sParaKeyWord
            End Get
            Set(ByVal Value As String)
                m_sParaKeyWord = Value
            End Set
        End Property

        '获取我的任务{进行中、我的任务、文件传递}
        Function GetUserProcessing(ByVal cnndata As SqlClient.SqlConnection) As DataTable


            ' An unset DateTime has Year 1, so an unset start becomes 30 days before now and an
            ' unset end becomes now. For example, a call made at noon with both dates unset covers
            ' the 30 days up to noon. Both replacements are stored in the fields, so a second call
            ' on the same instance reuses the first call's range rather than moving with the
            ' clock.
            If m_iStartDate.Year = 1 Then m_iStartDate = Now.AddDays(-30)
            If m_iEndDate.Year = 1 Then m_iEndDate = Now
            CmmStar(cnndata, "GetUserProcessing")
            CmmData.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = m_iStartDate
            CmmData.Parameters.Add("@Para", SqlDbType.SmallInt).Value = m_iPara
            CmmData.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = m_iEndDate
            CmmData.Parameters.Add("@ParaKeyWord", SqlDbType.VarChar).Value = m_sParaKeyWord

            CmmEnd(GetUserProcessing, 1, 0)
        End Function


    End Class

    ''' <summary>
    ''' Sends ID to GetCategoryRight and returns the table.
    ''' </summary>
    Public Class Cls_GetCategoryRight : Inherits ClsAcNew

        Private i_ID As Integer

        Public Property ID() As Integer
            Get
                Return i_ID
            End Get
            Set(ByVal Value As Integer)
                i_ID = Value
            End Set
        End Property

        '_\我的文件\权限设置\
        Function GetCategoryRight(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetCategoryRight")
            CmmData.Parameters.Add("@ID", SqlDbType.Int).Value = i_ID
            CmmEnd(GetCategoryRight, 1, 0)
        End Function

    End Class
    ''' <summary>
    ''' Sends UID and UserName to GetInfoBoxCID and returns the table.
    ''' </summary>
    Public Class Cls_GetInfoBoxCID : Inherits ClsAcNew

        Private m_sUserName As String
        Private m_iUID As Integer

        Public Property UID() As Integer
            Get
                Return m_iUID
            End Get
            Set(ByVal Value As Integer)
                m_iUID = Value
            End Set
        End Property

        Public Property UserName() As String
            Get
                Return m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property

        Function GetInfoBoxCID(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetInfoBoxCID")
            CmmData.Parameters.Add("@UID", SqlDbType.Int).Value = m_iUID
            CmmData.Parameters.Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
            CmmEnd(GetInfoBoxCID, 1, 0)

        End Function

    End Class
    ''' <summary>
    ''' Takes no inputs and returns the GetMyInfoBox table.
    ''' </summary>
    Public Class Cls_GetMyInfoBox : Inherits ClsAcNew

        Function GetMyInfoBox(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetMyInfoBox")
            CmmEnd(GetMyInfoBox, 1, 0)

        End Function

    End Class

    ''' <summary>
    ''' Sends a SmallInt ID and a BigInt CID to GetAuthor.
    ''' </summary>
    Public Class Cls_GetAuthor : Inherits ClsAcNex

        Private m_iID As Short
        Private m_iCID As Long
        Public Property ID() As Short
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Short)
                m_iID = Value
            End Set
        End Property
        Public Property CID() As Long
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Function GetAuthor(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetAuthor")
            CmmData.Parameters.Add("@ID", SqlDbType.SmallInt).Value = m_iID
            CmmData.Parameters.Add("@CID", SqlDbType.BigInt).Value = m_iCID

            CmmEnd(GetAuthor, 1, 0, 999)
        End Function
    End Class

    ''' <summary>
    ''' Sends Para to GetCataData. It defaults to "", so an unset Para goes out as an empty string.
    ''' </summary>
    Public Class Cls_GetCataData : Inherits ClsAcNec

        Private m_sPara As String = ""

        Public Property Para() As String
            Get
                Return m_sPara
            End Get
            Set(ByVal Value As String)
                m_sPara = Value
            End Set
        End Property

        Function GetCataData(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GetCataData")
            CmmData.Parameters.Add("@Para", SqlDbType.VarChar).Value = m_sPara
            CmmEnd(GetCataData, 1, 0, 999)
        End Function
    End Class
    Public Class Cls_GetAllPath : Inherits ClsAcNec

        Dim s_sv As String
        Dim s_db As String

        Public Property SV() As String
            Get
                Return s_sv
            End Get
            Set(ByVal Value As String)
                s_sv = Value
            End Set
        End Property
        Public Property DB() As String
            Get
                Return s_db
            End Get
            Set(ByVal Value As String)
                s_db = Value
            End Set
        End Property

        Function GetAllPath(ByVal cnndata As SqlClient.SqlConnection) As String
            Dim iRest As Integer

            ' Only when both SV and DB are non-empty does m_sPassword become Password & ",###" &
            ' SV & "," & DB; for example, SV "S1" and DB "D1" append ",###S1,D1". If either is
            ' empty, m_sPassword is left unchanged.
            If s_sv <> "" And s_db <> "" Then m_sPassword = Password & ",###" & s_sv & "," & s_db

            CmmStar(cnndata, "GetAllPath")
            With CmmData.Parameters
                .Add("@Path", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output
                CmmEnd(iRest, 1, 0)
                If iRest Then
                    GetAllPath = .Item("@Path").Value
                End If
            End With
        End Function

    End Class
    ''' <summary>
    ''' Sends FolderID to GetAllOrg and returns the table.
    ''' </summary>
    Public Class Cls_GetAllOrg : Inherits ClsAcNew
        Private m_iFolderID As Integer
        Public Property FolderID() As Integer
            Get
                Return m_iFolderID
            End Get
            Set(ByVal Value As Integer)
                m_iFolderID = Value
            End Set
        End Property
        Function GetAllOrg(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetAllOrg")
            ' The value goes out under the name "@FodlerID", which is spelled differently from the
            ' property.
            CmmData.Parameters.Add("@FodlerID", SqlDbType.Int).Value = m_iFolderID
            CmmEnd(GetAllOrg, 1, 0)
        End Function
    End Class

    ''' <summary>
    ''' Takes no inputs and returns the GetUserScript table.
    ''' </summary>
    Public Class Cls_GetUserScript : Inherits ClsAcNew

        '_\文件状态\生成用户操作脚本\
        Function GetUserScript(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetUserScript")

            CmmEnd(GetUserScript, 1, 0)
        End Function

    End Class
    ''' <summary>
    ''' Sends CID to GetAllDistinctOtherField and returns the table.
    ''' </summary>
    Public Class Cls_GetAllDistinctOtherField : Inherits ClsAcNex


        Private m_iCID As Long
        Public Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Function GetAllDistinctOtherField(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetAllDistinctOtherField")
            CmmData.Parameters.Add("@CID", SqlDbType.BigInt).Value = m_iCID
            CmmEnd(GetAllDistinctOtherField, 1, 0, 999)
        End Function

    End Class
    ''' <summary>
    ''' Sends CID to GetOtherFieldRefer and returns the table.
    ''' </summary>
    Public Class Cls_GetOtherFieldRefer : Inherits ClsAcNex


        Private m_iCID As Long
        Public Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Function GetOtherFieldRefer(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetOtherFieldRefer")
            CmmData.Parameters.Add("@CID", SqlDbType.BigInt).Value = m_iCID
            CmmEnd(GetOtherFieldRefer, 1, 0, 999)
        End Function

    End Class

    ''' <summary>
    ''' Sends Sequence to GetOtherField, where -1 means no value.
    ''' </summary>
    Public Class Cls_GetOtherField : Inherits ClsAcNec
        Private m_iSequence As Short
        Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        ''' <summary>
        ''' Starts Sequence at -1, so an instance that never sets it sends NULL rather than 0.
        ''' </summary>
        Public Sub New()
            m_iSequence = -1
        End Sub
        Function GetOtherField(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            CmmStar(cnndata, "GetOtherField")
            ' -1 is sent as SQL NULL and any other value is sent as it is. For example, Sequence
            ' -1 sends NULL, 0 sends 0, and 3 sends 3.
            CmmData.Parameters.Add("@Sequence", SqlDbType.SmallInt).Value = IIf(m_iSequence = -1, DBNull.Value, m_iSequence)
            CmmEnd(GetOtherField, 1, 0, 999)
        End Function

    End Class

    ''' <summary>
    ''' Sends all seven point fields to GeogMapPointInfo in one call, whatever Operation holds.
    ''' </summary>
    Public Class Cls_GeogMapPointInfo : Inherits ClsAcNew

        ''' <summary>
        ''' The string fields start as "", so unset strings go out as empty strings, and the integer
        ''' fields go out as 0.
        ''' </summary>
        Private m_sOperation As String = ""
        Private m_iPointID As Integer
        Private m_sGeogStr As String = ""
        Private m_iMapID As Integer
        Private m_iPointX As Integer
        Private m_iPointY As Integer
        Private m_iShowMode As Integer

        Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
            End Set
        End Property
        Property PointID() As Integer
            Get
                Return m_iPointID
            End Get
            Set(ByVal Value As Integer)
                m_iPointID = Value
            End Set
        End Property
        Property GeogStr() As String
            Get
                Return m_sGeogStr
            End Get
            Set(ByVal Value As String)
                m_sGeogStr = Value
            End Set
        End Property
        Property MapID() As Integer
            Get
                Return m_iMapID
            End Get
            Set(ByVal Value As Integer)
                m_iMapID = Value
            End Set
        End Property
        Property PointX() As Integer
            Get
                Return m_iPointX
            End Get
            Set(ByVal Value As Integer)
                m_iPointX = Value
            End Set
        End Property
        Property PointY() As Integer
            Get
                Return m_iPointY
            End Get
            Set(ByVal Value As Integer)
                m_iPointY = Value
            End Set
        End Property
        Property ShowMode() As Integer
            Get
                Return m_iShowMode
            End Get
            Set(ByVal Value As Integer)
                m_iShowMode = Value
            End Set
        End Property

        Function GeogMapPointInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GeogMapPointInfo")
            With CmmData.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@PointID", SqlDbType.Int).Value = m_iPointID
                .Add("@GeogStr", SqlDbType.VarChar).Value = m_sGeogStr
                .Add("@MapID", SqlDbType.Int).Value = m_iMapID
                .Add("@PointX", SqlDbType.Int).Value = m_iPointX
                .Add("@PointY", SqlDbType.Int).Value = m_iPointY
                .Add("@ShowMode", SqlDbType.Int).Value = m_iShowMode
            End With
            CmmEnd(GeogMapPointInfo, 1, 0)
        End Function

    End Class
    ''' <summary>
    ''' Sends all seven map fields to GeogMapInfo in one call, in the same way as
    ''' Cls_GeogMapPointInfo.
    ''' </summary>
    Public Class Cls_GeogMapInfo : Inherits ClsAcNew

        Private m_sOperation As String = ""
        Private m_iMapID As Integer
        Private m_sMapName As String = ""
        Private m_iMapWidth As Integer
        Private m_iMapHeith As Integer
        Private m_sSuffix As String = ""
        Private m_iSize As Integer

        Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
            End Set
        End Property
        Property MapID() As Integer
            Get
                Return m_iMapID
            End Get
            Set(ByVal Value As Integer)
                m_iMapID = Value
            End Set
        End Property
        Property MapName() As String
            Get
                Return m_sMapName
            End Get
            Set(ByVal Value As String)
                m_sMapName = Value
            End Set
        End Property
        Property MapWidth() As Integer
            Get
                Return m_iMapWidth
            End Get
            Set(ByVal Value As Integer)
                m_iMapWidth = Value
            End Set
        End Property
        Property MapHeith() As Integer
            Get
                Return m_iMapHeith
            End Get
            Set(ByVal Value As Integer)
                m_iMapHeith = Value
            End Set
        End Property
        Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property
        Property Size() As Integer
            Get
                Return m_iSize
            End Get
            Set(ByVal Value As Integer)
                m_iSize = Value
            End Set
        End Property

        Function GeogMapInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            CmmStar(cnndata, "GeogMapInfo")
            With CmmData.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@MapID", SqlDbType.Int).Value = m_iMapID
                .Add("@MapName", SqlDbType.VarChar).Value = m_sMapName
                .Add("@MapWidth", SqlDbType.Int).Value = m_iMapWidth
                .Add("@MapHeith", SqlDbType.Int).Value = m_iMapHeith
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Size", SqlDbType.Int).Value = m_iSize
            End With
            CmmEnd(GeogMapInfo, 1, 0)
        End Function

    End Class


End Module
