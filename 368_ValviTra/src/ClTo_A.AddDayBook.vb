' Writes one day-book entry through "adddaybook". The caller fills the properties and calls
' AddDayBook with a connection, which starts with cmmStar, adds twelve parameters from the fields
' and finishes with cmmEnd. MailID is the one field with a sentinel: it starts at -1, and -1 is
' sent as NULL, so an entry with no mail ID needs no extra step.
Partial Public Module ClTo_A
    Public Class Cls_AddDayBook : Inherits ClToMod.ClsAcNec
        ' AddDayBook
        Private m_dTime As String
        Private m_sProcess As String
        Private m_sAuthor As String
        Private m_sAddress As String
        Private m_sDescription As String
        ''' <summary>
        ''' m_iBatch holds a String and is sent unchanged as VarChar.
        ''' </summary>
        Private m_iBatch As String
        ''' <summary>
        ''' Sequence is Short but goes out as VarChar, so its text is sent: 3 is sent as "3".
        ''' </summary>
        Private m_iSequence As Short
        Private m_iSendTo As Integer
        Private m_iSMS As Short
        Private m_sMphone As String
        Private m_sSubject As String
        ''' <summary>
        ''' The starting value -1 marks MailID as unset. Any other value, including 0, is sent as a
        ''' real ID.
        ''' </summary>
        Private m_iMailID As Integer = -1   '@MailID Int,
        '--------------------------------------------------------------------
        Public Property Time() As String
            Get
                Return m_dTime
            End Get
            Set(ByVal myv As String)
                m_dTime = myv
            End Set
        End Property
        Public Property Process() As String
            Get
                Return m_sProcess
            End Get
            Set(ByVal myv As String)
                m_sProcess = myv
            End Set
        End Property
        Public Property Author() As String
            Get
                Return m_sAuthor
            End Get
            Set(ByVal myv As String)
                m_sAuthor = myv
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
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal myv As String)
                m_sDescription = myv
            End Set
        End Property
        Public Property Batch() As String
            Get
                Return m_iBatch
            End Get
            Set(ByVal myv As String)
                m_iBatch = myv
            End Set
        End Property
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal myv As Short)
                m_iSequence = myv
            End Set
        End Property
        Public Property SendTo() As Integer
            Get
                Return m_iSendTo
            End Get
            Set(ByVal Value As Integer)
                m_iSendTo = Value
            End Set
        End Property
        Public Property SMS() As Short
            Get
                Return m_iSMS
            End Get
            Set(ByVal Value As Short)
                m_iSMS = Value
            End Set
        End Property
        Public Property Mphone() As String
            Get
                Return m_sMphone
            End Get
            Set(ByVal Value As String)
                m_sMphone = Value
            End Set
        End Property
        Public Property Subject() As String
            Get
                Return m_sSubject
            End Get
            Set(ByVal Value As String)
                m_sSubject = Value
            End Set
        End Property
        Public Property MailID() As Integer
            Get
                Return m_iMailID
            End Get
            Set(ByVal Value As Integer)
                m_iMailID = Value
            End Set
        End Property
        Public Function AddDayBook(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            cmmStar(cnndata, "adddaybook")
            With cmmdata.Parameters
                .Add("@Time", SqlDbType.VarChar).Value = m_dTime
                .Add("@Process", SqlDbType.VarChar).Value = m_sProcess
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
                .Add("@Address", SqlDbType.VarChar).Value = m_sAddress
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@Batch", SqlDbType.VarChar).Value = m_iBatch
                .Add("@Sequence", SqlDbType.VarChar).Value = m_iSequence
                .Add("@SendTo", SqlDbType.Int).Value = m_iSendTo
                .Add("@SMS", SqlDbType.SmallInt).Value = m_iSMS
                .Add("@Mphone", SqlDbType.VarChar).Value = m_sMphone
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                ' With MailID left at -1 the parameter is DBNull.Value, and with MailID set to 42
                ' it is 42. IIf evaluates both arms before choosing, which does no harm here
                ' because neither arm has side effects.
                .Add("@MailID", SqlDbType.Int).Value = IIf(m_iMailID = -1, DBNull.Value, m_iMailID)
            End With
            ' The DataTable result comes only from passing the return variable to cmmEnd along
            ' with 1 and 4.
            cmmEnd(AddDayBook, 1, 4)
        End Function
    End Class
End Module
