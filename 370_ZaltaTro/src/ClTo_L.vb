' Wraps three stored procedure calls behind property bags. Each class keeps its inputs in private
' fields set through properties. Its one public method calls cmmStar with the given connection and
' a procedure name, adds one parameter per field to cmmdata, then calls cmmEnd and returns the
' value left in its local result variable. The properties must therefore be set before that method
' runs. The parameters are added only after cmmStar, so they go onto whatever command cmmdata
' holds at that point.
Partial Public Module ClTo_L
    Partial Public Class Cls_LinkDB
        Inherits ClToMod.ClsAcNex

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
        ''' Runs SQL Server's sp_attach_db, which attaches an existing database from a data file and
        ''' a log file under the given name. The name and paths are read from the fields at call
        ''' time, so the values last set are the ones sent. The result is whatever cmmEnd leaves in
        ''' iReturn, which starts at 0.
        ''' </summary>
        Public Function LinkDB(ByRef cnndata As SqlClient.SqlConnection) As Integer
            Dim iReturn As Integer
            cmmStar(cnndata, "sp_attach_db")
            With cmmdata.Parameters
                .Add("@dbname", SqlDbType.VarChar).Value = m_sDatabaseName
                .Add("@filename1", SqlDbType.VarChar).Value = m_sDB_DataFile
                .Add("@filename2", SqlDbType.VarChar).Value = m_sDB_LogFile
            End With
            cmmEnd(iReturn, 1, 0)
            Return iReturn
        End Function
    End Class

    Partial Public Class Cls_LoginInfo
        Inherits ClToMod.ClsAcNew
        Private m_sAction As String
        Public Property Action() As String
            Get
                Return m_sAction
            End Get
            Set(ByVal Value As String)
                m_sAction = Value
            End Set
        End Property
        Private m_iLID As Int32
        Public Property LID() As Int32
            Get
                Return m_iLID
            End Get
            Set(ByVal Value As Int32)
                m_iLID = Value
            End Set
        End Property
        Private m_iUID As Int32
        Public Property UID() As Int32
            Get
                Return m_iUID
            End Get
            Set(ByVal Value As Int32)
                m_iUID = Value
            End Set
        End Property
        ''' <summary>
        ''' The times are kept as plain strings and sent as VarChar, so any text format reaches the
        ''' procedure unchanged and any date parsing happens there.
        ''' </summary>
        Private m_dStartTime As String
        Public Property StartTime() As String
            Get
                Return m_dStartTime
            End Get
            Set(ByVal Value As String)
                m_dStartTime = Value
            End Set
        End Property
        Private m_dEndTime As String
        Public Property EndTime() As String
            Get
                Return m_dEndTime
            End Get
            Set(ByVal Value As String)
                m_dEndTime = Value
            End Set
        End Property
        Private m_dActiveTime As String
        Public Property ActiveTime() As String
            Get
                Return m_dActiveTime
            End Get
            Set(ByVal Value As String)
                m_dActiveTime = Value
            End Set
        End Property
        Private m_sLoginIP As String
        Public Property LoginIP() As String
            Get
                Return m_sLoginIP
            End Get
            Set(ByVal Value As String)
                m_sLoginIP = Value
            End Set
        End Property
        ''' <summary>
        ''' Despite its prefix this field is a String, and it is sent as VarChar.
        ''' </summary>
        Private m_iLsession As String
        Public Property Lsession() As String
            Get
                Return m_iLsession
            End Get
            Set(ByVal Value As String)
                m_iLsession = Value
            End Set
        End Property
        Private m_sCBrowser As String
        Public Property CBrowser() As String
            Get
                Return m_sCBrowser
            End Get
            Set(ByVal Value As String)
                m_sCBrowser = Value
            End Set
        End Property
        ''' <summary>
        ''' OnlineStatus is an Int16 but is sent as TinyInt, so it must lie in 0..255; a value such
        ''' as -1 or 300 cannot be converted when the command runs. LPurpose and LEffect below
        ''' follow the same rule.
        ''' </summary>
        Private m_iOnlineStatus As Int16
        Public Property OnlineStatus() As Int16
            Get
                Return m_iOnlineStatus
            End Get
            Set(ByVal Value As Int16)
                m_iOnlineStatus = Value
            End Set
        End Property
        Private m_sDescription As String
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        Private m_iLPurpose As Int16
        Public Property LPurpose() As Int16
            Get
                Return m_iLPurpose
            End Get
            Set(ByVal Value As Int16)
                m_iLPurpose = Value
            End Set
        End Property
        Private m_iLEffect As Int16
        Public Property LEffect() As Int16
            Get
                Return m_iLEffect
            End Get
            Set(ByVal Value As Int16)
                m_iLEffect = Value
            End Set
        End Property

        ''' <summary>
        ''' Sends all thirteen fields to the logininfo procedure and returns the DataTable that
        ''' cmmEnd leaves in dttReturn, which starts as Nothing. String fields that were never set
        ''' go out with a value of Nothing rather than DBNull, unlike the empty-string handling in
        ''' LPEOtherInfo.
        ''' </summary>
        Public Function LoginInfo(ByRef cnndata As SqlClient.SqlConnection) As System.Data.DataTable
            Dim dttReturn As System.Data.DataTable
            cmmStar(cnndata, "logininfo")
            With cmmdata.Parameters
                .Add("@Action", SqlDbType.VarChar).Value = m_sAction
                .Add("@LID", SqlDbType.Int).Value = m_iLID
                .Add("@UID", SqlDbType.Int).Value = m_iUID
                .Add("@StartTime", SqlDbType.VarChar).Value = m_dStartTime
                .Add("@EndTime", SqlDbType.VarChar).Value = m_dEndTime
                .Add("@ActiveTime", SqlDbType.VarChar).Value = m_dActiveTime
                .Add("@LoginIP", SqlDbType.VarChar).Value = m_sLoginIP
                .Add("@Lsession", SqlDbType.VarChar).Value = m_iLsession
                .Add("@CBrowser", SqlDbType.VarChar).Value = m_sCBrowser
                .Add("@OnlineStatus", SqlDbType.TinyInt).Value = m_iOnlineStatus
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@LPurpose", SqlDbType.TinyInt).Value = m_iLPurpose
                .Add("@LEffect", SqlDbType.TinyInt).Value = m_iLEffect
            End With
            cmmEnd(dttReturn, 1, 0)
            Return dttReturn
        End Function
    End Class
    Partial Public Class Cls_LPEOtherInfo
        Inherits ClToMod.ClsAcNew
        Private m_sAction As String
        Public Property Action() As String
            Get
                Return m_sAction
            End Get
            Set(ByVal Value As String)
                m_sAction = Value
            End Set
        End Property
        ''' <summary>
        ''' LID is a Long here, while it is an Int32 in Cls_LoginInfo, and it is sent as BigInt, so
        ''' it can carry the full 64-bit range.
        ''' </summary>
        Private m_iLID As Long
        Public Property LID() As Long
            Get
                Return m_iLID
            End Get
            Set(ByVal Value As Long)
                m_iLID = Value
            End Set
        End Property
        Private m_sLPOther As String
        Public Property LPOther() As String
            Get
                Return m_sLPOther
            End Get
            Set(ByVal Value As String)
                m_sLPOther = Value
            End Set
        End Property
        Private m_sLEOther As String
        Public Property LEOther() As String
            Get
                Return m_sLEOther
            End Get
            Set(ByVal Value As String)
                m_sLEOther = Value
            End Set
        End Property
        Private m_iUID As Int32
        Public Property UID() As Int32
            Get
                Return m_iUID
            End Get
            Set(ByVal Value As Int32)
                m_iUID = Value
            End Set
        End Property
        ''' <summary>
        ''' The time is stored as text. The setter formats the Date with ToString under the current
        ''' culture, and the getter parses it back with CDate. A round trip therefore needs the same
        ''' culture at both ends, and this same text is what feeds the DateTime parameter.
        ''' </summary>
        Private m_dStartTime As String
        Public Property StartTime() As Date
            Get
                Return CDate(m_dStartTime)
            End Get
            Set(ByVal Value As Date)
                m_dStartTime = Value.ToString
            End Set
        End Property
        Private m_dEndTime As String
        Public Property EndTime() As Date
            Get
                Return CDate(m_dEndTime)
            End Get
            Set(ByVal Value As Date)
                m_dEndTime = Value.ToString
            End Set
        End Property

        ''' <summary>
        ''' Sends the seven fields to the LPEOtherInfo procedure and returns the DataTable that
        ''' cmmEnd leaves in dttReturn, or Nothing if none is assigned.
        ''' </summary>
        Public Function LPEOtherInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Dim dttReturn As DataTable
            cmmStar(cnndata, "LPEOtherInfo")
            With cmmdata.Parameters
                .Add("@Action", SqlDbType.VarChar).Value = m_sAction
                .Add("@LID", SqlDbType.BigInt).Value = m_iLID
                .Add("@LPOther", SqlDbType.VarChar).Value = m_sLPOther
                .Add("@LEOther", SqlDbType.VarChar).Value = m_sLEOther
                .Add("@UID", SqlDbType.Int).Value = m_iUID
                ' An empty or never-set start time is sent as DBNull, because in VB a Nothing
                ' string compares equal to "". For example, with StartTime never assigned, IIf
                ' picks System.DBNull.Value. Otherwise the stored text is passed, and it must
                ' convert to a DateTime when the command runs. EndTime on the next line works the
                ' same way.
                .Add("@StartTime", SqlDbType.DateTime).Value = IIf(m_dStartTime = "", System.DBNull.Value, m_dStartTime)
                .Add("@EndTime", SqlDbType.DateTime).Value = IIf(m_dEndTime = "", System.DBNull.Value, m_dEndTime)
            End With
            cmmEnd(dttReturn, 1, 0)
            Return dttReturn
        End Function
    End Class

End Module
