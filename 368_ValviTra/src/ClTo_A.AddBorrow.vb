' Sends one borrow record through the name "AddBorrow". The caller sets the properties, then calls
' AddBorrow with a connection. AddBorrow passes the connection and name to cmmStar, loads every
' field into cmmdata as a VarChar parameter, and finishes with cmmEnd. The setters only store
' values, so nothing is checked or sent until AddBorrow runs.
Partial Public Module ClTo_A
    Public Class Cls_AddBorrow : Inherits ClToMod.ClsAcNec
        'AddBorrow
        Private m_iSequence As Short
        Private m_sMode As String
        Private m_sBorrower As String
        Private m_sAddress As String
        ''' <summary>
        ''' Bo_Time is kept as text and passed on exactly as set; no date parsing or culture
        ''' formatting happens in this class.
        ''' </summary>
        Private m_dBo_Time As String
        Private m_sRatifier As String
        Private m_sDescription As String

        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal myv As Short)
                m_iSequence = myv
            End Set
        End Property
        Public Property Mode() As String
            Get
                Return m_sMode
            End Get
            Set(ByVal myv As String)
                m_sMode = myv
            End Set
        End Property
        Public Property Borrower() As String
            Get
                Return m_sBorrower
            End Get
            Set(ByVal myv As String)
                m_sBorrower = myv
            End Set
        End Property
        Public Property Address() As String
            Get
                Return m_sAddress
            End Get
            Set(ByVal myv As String)
                m_sAddress = myv
            End Set
        End Property
        Public Property Bo_Time() As String
            Get
                Return m_dBo_Time
            End Get
            Set(ByVal myv As String)
                m_dBo_Time = myv
            End Set
        End Property
        Public Property Ratifier() As String
            Get
                Return m_sRatifier
            End Get
            Set(ByVal myv As String)
                m_sRatifier = myv
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal myv As String)
                m_sDescription = myv
            End Set
        End Property
        Public Function AddBorrow(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            cmmStar(cnndata, "AddBorrow")
            With cmmdata.Parameters
                .Add("@Sequence", SqlDbType.VarChar).Value = m_iSequence
                .Add("@Mode", SqlDbType.VarChar).Value = m_sMode
                .Add("@Bo_Time", SqlDbType.VarChar).Value = m_dBo_Time
                .Add("@Borrower", SqlDbType.VarChar).Value = m_sBorrower
                .Add("@Address", SqlDbType.VarChar).Value = m_sAddress
                .Add("@Ratifier", SqlDbType.VarChar).Value = m_sRatifier
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' AddBorrow never assigns its own result except by handing its return variable to
            ' cmmEnd along with 4 and 6, so the DataTable it returns is whatever that call leaves
            ' there.
            cmmEnd(AddBorrow, 4, 6)
        End Function
    End Class
End Module
