' Wraps four SQL Server stored procedures as classes. Callers set the properties, which are only
' stored in fields, then call the single method. That method passes the connection and procedure
' name to cmmStar, adds one typed parameter per field to the inherited cmmdata command, and hands
' its own return variable to cmmEnd. Three classes return a DataTable and build on ClsAcNec, while
' the database class returns an Integer and builds on ClsAcNew. An instance keeps its values, so
' the method can be called again with the same inputs.
Imports ClToMod

Public Module ClTo_T

    Public Class Cls_TB_djb : Inherits ClsAcNec
        Private m_sDesc1 As String
        Private m_sDesc2 As String
        Private m_sDesc3 As String

        Property Desc1 As String
            Get
                Return m_sDesc1
            End Get
            Set(value As String)
                m_sDesc1 = value
            End Set
        End Property

        Property Desc2 As String
            Get
                Return m_sDesc2
            End Get
            Set(value As String)
                m_sDesc2 = value
            End Set
        End Property

        Property Desc3 As String
            Get
                Return m_sDesc3
            End Get
            Set(value As String)
                m_sDesc3 = value
            End Set
        End Property

        ''' <summary>
        ''' cmmStar must run first, because cmmdata.Parameters is used right after it, and every
        ''' parameter must be added before cmmEnd runs; the parameter names must match those the
        ''' procedure declares.
        ''' </summary>
        Function TB_djb(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Dim sStoredProcName As String = "TB_djb"
            cmmStar(cnndata, sStoredProcName)
            With cmmdata.Parameters
                ' A VarChar parameter with no size takes its length from the value, for example 5
                ' for "Alpha". A Desc field that was never set stays Nothing, and ADO.NET does not
                ' send Nothing as SQL NULL.
                .Add("@Desc1", SqlDbType.VarChar).Value = m_sDesc1
                .Add("@Desc2", SqlDbType.VarChar).Value = m_sDesc2
                .Add("@Desc3", SqlDbType.VarChar).Value = m_sDesc3
            End With
            ' The function's own return variable is handed to cmmEnd, and no other line here
            ' assigns it, so the returned table is whatever cmmEnd leaves in it.
            cmmEnd(TB_djb, 1, 0, 999)
        End Function
    End Class

    ''' <summary>
    ''' Same pattern as Cls_TB_djb, with a date range added ahead of the three text values.
    ''' </summary>
    Public Class Cls_TW_TsajTjb : Inherits ClsAcNec
        ''' <summary>
        ''' An unset Date field stays at Date.MinValue, in year 1, which is below the 1753 lower
        ''' bound of SqlDbType.DateTime, so both dates must be set before the call.
        ''' </summary>
        Private m_dDateFrom As Date
        Private m_dDateTo As Date
        Private m_sDesc1 As String
        Private m_sDesc2 As String
        Private m_sDesc3 As String

        Property DateFrom As Date
            Get
                Return m_dDateFrom
            End Get
            Set(value As Date)
                m_dDateFrom = value
            End Set
        End Property

        Property DateTo As Date
            Get
                Return m_dDateTo
            End Get
            Set(value As Date)
                m_dDateTo = value
            End Set
        End Property

        Property Desc1 As String
            Get
                Return m_sDesc1
            End Get
            Set(value As String)
                m_sDesc1 = value
            End Set
        End Property

        Property Desc2 As String
            Get
                Return m_sDesc2
            End Get
            Set(value As String)
                m_sDesc2 = value
            End Set
        End Property

        Property Desc3 As String
            Get
                Return m_sDesc3
            End Get
            Set(value As String)
                m_sDesc3 = value
            End Set
        End Property

        Function TW_TsajTjb(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Dim sStoredProcName As String = "TW_TsajTjb"
            cmmStar(cnndata, sStoredProcName)
            With cmmdata.Parameters
                .Add("@DateFrom", SqlDbType.DateTime).Value = m_dDateFrom
                .Add("@DateTo", SqlDbType.DateTime).Value = m_dDateTo
                .Add("@Desc1", SqlDbType.VarChar).Value = m_sDesc1
                .Add("@Desc2", SqlDbType.VarChar).Value = m_sDesc2
                .Add("@Desc3", SqlDbType.VarChar).Value = m_sDesc3
            End With
            cmmEnd(TW_TsajTjb, 1, 0, 999)
        End Function
    End Class


    ''' <summary>
    ''' Same fields, properties and parameters as Cls_TW_TsajTjb; only the procedure it calls
    ''' differs.
    ''' </summary>
    Public Class Cls_TW_Tsajdjb : Inherits ClsAcNec
        Private m_dDateFrom As Date
        Private m_dDateTo As Date
        Private m_sDesc1 As String
        Private m_sDesc2 As String
        Private m_sDesc3 As String

        Property DateFrom As Date
            Get
                Return m_dDateFrom
            End Get
            Set(value As Date)
                m_dDateFrom = value
            End Set
        End Property

        Property DateTo As Date
            Get
                Return m_dDateTo
            End Get
            Set(value As Date)
                m_dDateTo = value
            End Set
        End Property

        Property Desc1 As String
            Get
                Return m_sDesc1
            End Get
            Set(value As String)
                m_sDesc1 = value
            End Set
        End Property

        Property Desc2 As String
            Get
                Return m_sDesc2
            End Get
            Set(value As String)
                m_sDesc2 = value
            End Set
        End Property

        Property Desc3 As String
            Get
                Return m_sDesc3
            End Get
            Set(value As String)
                m_sDesc3 = value
            End Set
        End Property

        ''' <summary>
        ''' Works like TW_TsajTjb: the same five parameters, in the same order, but sent to the
        ''' TW_Tsajdjb procedure.
        ''' </summary>
        Function TW_Tsajdjb(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Dim sStoredProcName As String = "TW_Tsajdjb"
            cmmStar(cnndata, sStoredProcName)
            With cmmdata.Parameters
                .Add("@DateFrom", SqlDbType.DateTime).Value = m_dDateFrom
                .Add("@DateTo", SqlDbType.DateTime).Value = m_dDateTo
                .Add("@Desc1", SqlDbType.VarChar).Value = m_sDesc1
                .Add("@Desc2", SqlDbType.VarChar).Value = m_sDesc2
                .Add("@Desc3", SqlDbType.VarChar).Value = m_sDesc3
            End With
            cmmEnd(TW_Tsajdjb, 1, 0, 999)
        End Function
    End Class

    ''' <summary>
    ''' Inherits ClsAcNew rather than ClsAcNec, and its method returns an Integer instead of a
    ''' table.
    ''' </summary>
    Public Class Cls_TransDatabase : Inherits ClsAcNew
        Private m_sDatabaseName As String

        Property DatabaseName As String
            Get
                Return m_sDatabaseName
            End Get
            Set(value As String)
                m_sDatabaseName = value
            End Set
        End Property

        Function TransDataBase(ByRef cnndata As SqlClient.SqlConnection) As Integer
            ' The procedure name is not the method name. The database name is passed as a
            ' parameter value, not spliced into the SQL text.
            Dim sStoredProcName As String = "TransDataFrom3Hmis"
            cmmStar(cnndata, sStoredProcName)
            cmmdata.Parameters.Add("@DatabaseName", SqlDbType.VarChar).Value = m_sDatabaseName
            ' cmmEnd gets two numbers here, where the DataTable methods pass three, and the
            ' Integer result comes back through the function's own variable.
            cmmEnd(TransDataBase, 1, 0)
        End Function
    End Class

End Module
