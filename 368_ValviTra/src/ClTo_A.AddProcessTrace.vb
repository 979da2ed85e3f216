' Sends one trace record through "AddProcessTrace". The record holds a mail ID, batch and
' sequence, a date, a mode, a process text, two names, an SMS phone, a description, and two extra
' values each of Integer, String and Date. Callers set the properties and then call
' AddProcessTrace with a connection. AddProcessTrace starts with cmmStar, adds the parameters from
' the fields, and ends with cmmEnd, which is the only source of the DataTable result. The two
' extra dates become NULL when unset, while PSDate is always sent as a value.
Partial Public Module ClTo_A
    Public Class Cls_AddProcessTrace : Inherits ClToMod.ClsAcNec

        Private m_iMailID As Integer
        ''' <summary>
        ''' Batch and Sequence are Integers here and go out as Int, unlike the Short versions in the
        ''' mail-to class.
        ''' </summary>
        Private m_iBatch As Integer
        Private m_iSequence As Integer
        ''' <summary>
        ''' PSDate has no NULL substitution, so an unset PSDate is sent as Date.MinValue rather than
        ''' NULL.
        ''' </summary>
        Private m_dPSDate As Date
        ''' <summary>
        ''' Mode is Short but goes out as TinyInt, so only 0 to 255 can be sent.
        ''' </summary>
        Private m_iMode As Short
        Private m_sProcess As String
        Private m_sCNameR As String
        Private m_sCNameT As String
        Private m_sSMSPhone As String
        Private m_sDescription As String
        ''' <summary>
        ''' PSint1 and PSint2 default to 0 and are sent as 0. Only the two extra dates get the NULL
        ''' treatment.
        ''' </summary>
        Private m_iPSint1 As Integer
        Private m_iPSint2 As Integer
        Private m_sPSChar1 As String
        Private m_sPSChar2 As String
        Private m_dPSDate1 As Date
        Private m_dPSDate2 As Date

        Public Property MailID() As Integer
            Get
                Return m_iMailID
            End Get
            Set(ByVal Value As Integer)
                m_iMailID = Value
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
        Public Property Sequence() As Integer
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Integer)
                m_iSequence = Value
            End Set
        End Property
        Public Property PSDate() As Date
            Get
                Return m_dPSDate
            End Get
            Set(ByVal Value As Date)
                m_dPSDate = Value
            End Set
        End Property
        Public Property Mode() As Short
            Get
                Return m_iMode
            End Get
            Set(ByVal myv As Short)
                m_iMode = myv
            End Set
        End Property
        Public Property Process() As String
            Get
                Return m_sProcess
            End Get
            Set(ByVal Value As String)
                m_sProcess = Value
            End Set
        End Property
        Public Property CNameR() As String
            Get
                Return m_sCNameR
            End Get
            Set(ByVal Value As String)
                m_sCNameR = Value
            End Set
        End Property
        Public Property CNameT() As String
            Get
                Return m_sCNameT
            End Get
            Set(ByVal Value As String)
                m_sCNameT = Value
            End Set
        End Property
        Public Property SMSPhone() As String
            Get
                Return m_sSMSPhone
            End Get
            Set(ByVal Value As String)
                m_sSMSPhone = Value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        Public Property PSint1() As Integer
            Get
                Return m_iPSint1
            End Get
            Set(ByVal Value As Integer)
                m_iPSint1 = Value
            End Set
        End Property
        Public Property PSint2() As Integer
            Get
                Return m_iPSint2
            End Get
            Set(ByVal Value As Integer)
                m_iPSint2 = Value
            End Set
        End Property
        Public Property PSChar1() As String
            Get
                Return m_sPSChar1
            End Get
            Set(ByVal Value As String)
                m_sPSChar1 = Value
            End Set
        End Property
        Public Property PSChar2() As String
            Get
                Return m_sPSChar2
            End Get
            Set(ByVal Value As String)
                m_sPSChar2 = Value
            End Set
        End Property
        Public Property PSDate1() As Date
            Get
                Return m_dPSDate1
            End Get
            Set(ByVal Value As Date)
                m_dPSDate1 = Value
            End Set
        End Property
        Public Property PSDate2() As Date
            Get
                Return m_dPSDate2
            End Get
            Set(ByVal Value As Date)
                m_dPSDate2 = Value
            End Set
        End Property
        Public Function AddProcessTrace(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            cmmStar(cnndata, "AddProcessTrace")
            With cmmdata.Parameters
                .Add("@MailID", SqlDbType.Int).Value = m_iMailID
                .Add("@Batch", SqlDbType.Int).Value = m_iBatch
                .Add("@Sequence", SqlDbType.Int).Value = m_iSequence
                .Add("@PSDate", SqlDbType.DateTime).Value = m_dPSDate
                .Add("@Mode", SqlDbType.TinyInt).Value = m_iMode
                .Add("@Process", SqlDbType.VarChar).Value = m_sProcess
                .Add("@CNameR", SqlDbType.VarChar).Value = m_sCNameR
                .Add("@CNameT", SqlDbType.VarChar).Value = m_sCNameT
                .Add("@SMSPhone", SqlDbType.VarChar).Value = m_sSMSPhone
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@PSint1", SqlDbType.Int).Value = m_iPSint1
                .Add("@PSint2", SqlDbType.Int).Value = m_iPSint2
                .Add("@PSChar1", SqlDbType.VarChar).Value = m_sPSChar1
                .Add("@PSChar2", SqlDbType.VarChar).Value = m_sPSChar2
                ' PSDate1 and PSDate2 go out as NULL when left unset. A value that is set must be
                ' a date from 1753 on.
                .Add("@PSDate1", SqlDbType.DateTime).Value = If(m_dPSDate1 = Date.MinValue, CObj(DBNull.Value), m_dPSDate1)
                .Add("@PSDate2", SqlDbType.DateTime).Value = If(m_dPSDate2 = Date.MinValue, CObj(DBNull.Value), m_dPSDate2)
            End With
            ' The DataTable result is set only through the return variable handed to cmmEnd along
            ' with 1 and 0.
            cmmEnd(AddProcessTrace, 1, 0)
        End Function

    End Class
End Module
