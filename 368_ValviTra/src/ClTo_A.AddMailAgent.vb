' Sends two user IDs, a time range, a subject and a description through "AddMailAgent", and the
' DataTable result comes from cmmEnd. Unlike most methods here it takes the connection ByVal,
' which only means the method cannot replace the caller's variable.
Partial Public Module ClTo_A
    Public Class Cls_AddMailAgent : Inherits ClToMod.ClsAcNew

        Private m_iCUID As Integer
        Private m_iAUID As Integer
        ''' <summary>
        ''' Both time fields are Strings, while their properties are Date and their parameters are
        ''' DateTime.
        ''' </summary>
        Private m_dFromTime As String
        Private m_dToTime As String
        Private m_sSubject As String
        Private m_sDescription As String

        Public Property CUID() As Integer
            Get
                Return m_iCUID
            End Get
            Set(ByVal Value As Integer)
                m_iCUID = Value
            End Set
        End Property
        Public Property AUID() As Integer
            Get
                Return m_iAUID
            End Get
            Set(ByVal Value As Integer)
                m_iAUID = Value
            End Set
        End Property
        ''' <summary>
        ''' The setter stores the Date as text through the implicit Date-to-String conversion, which
        ''' follows the current culture. The getter converts that text back to a Date.
        ''' </summary>
        Public Property FromTime() As Date
            Get
                Return m_dFromTime
            End Get
            Set(ByVal Value As Date)
                m_dFromTime = Value
            End Set
        End Property
        Public Property ToTime() As Date
            Get
                Return m_dToTime
            End Get
            Set(ByVal Value As Date)
                m_dToTime = Value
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
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property

        Public Function AddMailAgent(ByVal cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            cmmStar(cnndata, "AddMailAgent")
            With cmmdata.Parameters
                .Add("@CUID", SqlDbType.Int).Value = m_iCUID
                .Add("@AUID", SqlDbType.Int).Value = m_iAUID
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                ' The DateTime parameter receives the stored String, so the text made at set time
                ' has to be read back as a date when the parameters are sent.
                .Add("@FromTime", SqlDbType.DateTime).Value = m_dFromTime
                .Add("@ToTime", SqlDbType.DateTime).Value = m_dToTime
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' The DataTable result is set only by passing the return variable to cmmEnd along with
            ' 1 and 0.
            cmmEnd(AddMailAgent, 1, 0)
        End Function
    End Class
End Module
