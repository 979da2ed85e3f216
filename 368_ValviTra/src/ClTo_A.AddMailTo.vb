' Sends one mailing record through "addmailto". The record holds a batch and sequence, a mail
' type, receiver and address details, an officer, an answer flag, a day count, a UID and SMS data.
' Callers set the properties and then call AddMailTo with a connection. AddMailTo starts with
' cmmStar, adds the parameters in a fixed order, and ends with cmmEnd, which is where the
' DataTable result comes from.
Partial Public Module ClTo_A
    Public Class Cls_AddMailTo : Inherits ClToMod.ClsAcNec
        'AddMailTo
        Private m_iBatch As Short
        Private m_iSequence As Short
        Private m_sMode As String
        ''' <summary>
        ''' MailType is Short but the parameter is TinyInt, so only 0 to 255 can be sent. A value
        ''' such as 300 or -1 cannot be converted, and the send fails.
        ''' </summary>
        Private m_iMailType As Short
        Private m_sProcess As String
        Private m_sAddress As String
        Private m_sReceiver As String
        Private m_sZip As String
        Private m_sTel As String
        ''' <summary>
        ''' MailToTime is a real Date here, unlike the String dates in several other classes, and it
        ''' becomes text only when AddMailTo runs.
        ''' </summary>
        Private m_dMailToTime As Date
        Private m_sOfficer As String
        ''' <summary>
        ''' IsAnswer has the same TinyInt limit of 0 to 255 as MailType.
        ''' </summary>
        Private m_iIsAnswer As Short
        Private m_iDays As Short
        Private m_sDescription As String
        ''' <summary>
        ''' UID goes out as Int and has no zero check, so 0 is sent as 0.
        ''' </summary>
        Private m_iUID As Integer
        Private m_iSMS As Short
        Private m_sMphone As String
        '-------------------------------------------------------------------------
        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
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
        Public Property Mode() As String
            Get
                Return m_sMode
            End Get
            Set(ByVal myv As String)
                m_sMode = myv
            End Set
        End Property
        Public Property MailType() As Short
            Get
                Return m_iMailType
            End Get
            Set(ByVal myv As Short)
                m_iMailType = myv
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
        Public Property Receiver() As String
            Get
                Return m_sReceiver
            End Get
            Set(ByVal myv As String)
                m_sReceiver = myv
            End Set
        End Property
        Public Property Zip() As String
            Get
                Return m_sZip
            End Get
            Set(ByVal myv As String)
                m_sZip = myv
            End Set
        End Property
        Public Property Tel() As String
            Get
                Return m_sTel
            End Get
            Set(ByVal myv As String)
                m_sTel = myv
            End Set
        End Property
        Public Property MailToTime() As Date
            Get
                Return m_dMailToTime
            End Get
            Set(ByVal myv As Date)
                m_dMailToTime = myv
            End Set
        End Property
        Public Property Officer() As String
            Get
                Return m_sOfficer
            End Get
            Set(ByVal myv As String)
                m_sOfficer = myv
            End Set
        End Property
        Public Property IsAnswer() As Short
            Get
                Return m_iIsAnswer
            End Get
            Set(ByVal myv As Short)
                m_iIsAnswer = myv
            End Set
        End Property
        Public Property Days() As Short
            Get
                Return m_iDays
            End Get
            Set(ByVal myv As Short)
                m_iDays = myv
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
        Public Property Address() As String
            Get
                Return m_sAddress
            End Get
            Set(ByVal myv As String)
                m_sAddress = myv
            End Set
        End Property
        Public Property UID() As Integer
            Get
                Return m_iUID
            End Get
            Set(ByVal myv As Integer)
                m_iUID = myv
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
        ''' <summary>
        ''' Each parameter reads its field at call time, so an instance can be reused by changing
        ''' only the properties that differ between calls.
        ''' </summary>
        Public Function AddMailTo(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            cmmStar(cnndata, "addmailto")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@MailType", SqlDbType.TinyInt).Value = m_iMailType
                .Add("@Receiver", SqlDbType.VarChar).Value = m_sReceiver
                .Add("@IsAnswer", SqlDbType.TinyInt).Value = m_iIsAnswer
                .Add("@Days", SqlDbType.SmallInt).Value = m_iDays
                .Add("@Mode", SqlDbType.VarChar).Value = m_sMode
                .Add("@Process", SqlDbType.VarChar).Value = m_sProcess
                .Add("@Officer", SqlDbType.VarChar).Value = m_sOfficer
                .Add("@Address", SqlDbType.VarChar).Value = m_sAddress
                .Add("@Zip", SqlDbType.VarChar).Value = m_sZip
                .Add("@Tel", SqlDbType.VarChar).Value = m_sTel
                ' The date is sent in the sortable ISO 8601 form, so the text does not vary with
                ' regional settings. An unset MailToTime sends the text of 1 January of year 1.
                .Add("@MailToTime", SqlDbType.VarChar).Value = m_dMailToTime.ToString("s", System.Globalization.CultureInfo.InvariantCulture)
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@UID", SqlDbType.Int).Value = m_iUID
                .Add("@SMS", SqlDbType.SmallInt).Value = m_iSMS
                .Add("@Mphone", SqlDbType.VarChar).Value = m_sMphone
            End With
            ' The DataTable comes only from handing the return variable to cmmEnd along with 6 and
            ' 13.
            cmmEnd(AddMailTo, 6, 13)
        End Function
    End Class
End Module
