Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.SqlClient
''' <summary>
''' Collects the values for one PromptInfo call in private fields behind read-write properties, then
''' sends them all in PromptInfo. PromptInfo calls cmmStar with the connection and the name
''' "PromptInfo", adds one typed parameter per field to cmmdata, and then calls cmmEnd, so a caller
''' sets the properties first and calls PromptInfo last. Value-type fields that were never set go
''' out as their defaults: 0 for the numbers and Date's minimum for the times. The names cmmStar,
''' cmmEnd and cmmdata resolve through the inherited ClsAcNec.
''' </summary>
Public Module ClTo_P
    ''' <summary>
    ''' Sends all seventeen prompt fields to PromptInfo in one call and returns the table from
    ''' cmmEnd. Fields keep their values between calls on one instance.
    ''' </summary>
    Public Class Cls_PromptInfo
        Inherits ClsAcNec

        Private m_sAction As String
        Public Property Action() As String
            Get
                Action = m_sAction
            End Get
            Set(ByVal value As String)
                m_sAction = value
            End Set
        End Property

        ''' <summary>
        ''' An ID that was never set is 0, and 0 is sent as a real value, not left out.
        ''' </summary>
        Private m_iID As Integer
        Public Property ID() As Integer
            Get
                ID = m_iID
            End Get
            Set(ByVal value As Integer)
                m_iID = value
            End Set
        End Property


        ''' <summary>
        ''' OperUID and AdminUID are plain Integers with no checks here, so any value, negatives
        ''' included, reaches the call unchanged.
        ''' </summary>
        Private m_iOperUID As Integer
        Public Property OperUID() As Integer
            Get
                OperUID = m_iOperUID
            End Get
            Set(ByVal value As Integer)
                m_iOperUID = value
            End Set
        End Property

        Private m_iAdminUID As Integer
        Public Property AdminUID() As Integer
            Get
                AdminUID = m_iAdminUID
            End Get
            Set(ByVal value As Integer)
                m_iAdminUID = value
            End Set
        End Property

        Private m_sDecription As String
        Public Property Decription() As String
            Get
                Decription = m_sDecription
            End Get
            Set(ByVal value As String)
                m_sDecription = value
            End Set
        End Property
        Private m_dStartTime As Date
        Public Property StartTime() As Date
            Get

                StartTime = m_dStartTime
            End Get
            Set(ByVal value As Date)

                m_dStartTime = value
            End Set
        End Property
        ''' <summary>
        ''' Nothing in this class compares EndTime with StartTime, so an end before the start is
        ''' passed on as given.
        ''' </summary>
        Private m_dEndTime As Date
        Public Property EndTime() As Date
            Get

                EndTime = m_dEndTime
            End Get
            Set(ByVal value As Date)

                m_dEndTime = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 0 and is sent as 0 when never set.
        ''' </summary>
        Private m_iStatus As Short
        Public Property Status() As Short
            Get
                Status = m_iStatus
            End Get
            Set(ByVal value As Short)
                m_iStatus = value
            End Set
        End Property


        ''' <summary>
        ''' Promint1 to Promint3 are Integers sent as Int, which has the same range, so none of them
        ''' overflows on the way out.
        ''' </summary>
        Private m_iPromint1 As Integer
        Public Property Promint1() As Integer
            Get
                Promint1 = m_iPromint1
            End Get
            Set(ByVal value As Integer)
                m_iPromint1 = value
            End Set
        End Property


        Private m_iPromint2 As Integer
        Public Property Promint2() As Integer
            Get
                Promint2 = m_iPromint2
            End Get
            Set(ByVal value As Integer)
                m_iPromint2 = value
            End Set
        End Property


        Private m_iPromint3 As Integer
        Public Property Promint3() As Integer
            Get
                Promint3 = m_iPromint3
            End Get
            Set(ByVal value As Integer)
                m_iPromint3 = value
            End Set
        End Property

        ''' <summary>
        ''' Holds a Double even though its prefix matches the Integer fields. PromM2 and PromM3 are
        ''' the same, and all three go out as Money.
        ''' </summary>
        Private m_iPromM1 As Double
        Public Property PromM1() As Double
            Get
                PromM1 = m_iPromM1
            End Get
            Set(ByVal value As Double)
                m_iPromM1 = value
            End Set
        End Property

        Private m_iPromM2 As Double
        Public Property PromM2() As Double
            Get
                PromM2 = m_iPromM2
            End Get
            Set(ByVal value As Double)
                m_iPromM2 = value
            End Set
        End Property

        Private m_iPromM3 As Double
        Public Property PromM3() As Double
            Get
                PromM3 = m_iPromM3
            End Get
            Set(ByVal value As Double)
                m_iPromM3 = value
            End Set
        End Property

        ''' <summary>
        ''' PromCHR1 to PromCHR3 are sent as VarChar like Action, each sized from its own string.
        ''' </summary>
        Private m_sPromCHR1 As String
        Public Property PromCHR1() As String
            Get
                PromCHR1 = m_sPromCHR1
            End Get
            Set(ByVal value As String)
                m_sPromCHR1 = value
            End Set
        End Property

        Private m_sPromCHR2 As String
        Public Property PromCHR2() As String
            Get
                PromCHR2 = m_sPromCHR2
            End Get
            Set(ByVal value As String)
                m_sPromCHR2 = value
            End Set
        End Property

        Private m_sPromCHR3 As String
        Public Property PromCHR3() As String
            Get
                PromCHR3 = m_sPromCHR3
            End Get
            Set(ByVal value As String)
                m_sPromCHR3 = value
            End Set
        End Property

        ''' <summary>
        ''' Call cmmStar before touching cmmdata, because the parameters are added to whatever
        ''' command cmmStar leaves there. The connection is passed ByRef and is used only by cmmStar
        ''' in this method.
        ''' </summary>
        Public Function PromptInfo(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "PromptInfo")
            ' Each Add sets its Value straight from the field, so the call sends the state at this
            ' moment, including values left over from an earlier call.
            With cmmdata.Parameters
                .Add("@Action", SqlDbType.VarChar).Value = m_sAction
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@OperUID", SqlDbType.Int).Value = m_iOperUID
                .Add("@AdminUID", SqlDbType.Int).Value = m_iAdminUID
                ' This procedure takes @Decription, spelled like the property, while other
                ' procedures here take @Description. Each name must follow its own procedure.
                .Add("@Decription", SqlDbType.VarChar).Value = m_sDecription
                ' An unset Date holds the type's minimum value, which is below the smallest value
                ' SQL datetime accepts. Both times must therefore be set, or the call fails.
                ' Fractions of a second are kept only to datetime's precision of 1/300 of a
                ' second.
                .Add("@StartTime", SqlDbType.DateTime).Value = m_dStartTime
                .Add("@EndTime", SqlDbType.DateTime).Value = m_dEndTime
                ' Status is Short and the parameter is SmallInt, so the ranges match.
                .Add("@Status", SqlDbType.SmallInt).Value = m_iStatus
                .Add("@Promint1", SqlDbType.Int).Value = m_iPromint1
                .Add("@Promint2", SqlDbType.Int).Value = m_iPromint2
                .Add("@Promint3", SqlDbType.Int).Value = m_iPromint3
                ' Money keeps only four decimal places, so a Double such as 1.23456 cannot be
                ' stored exactly. A value beyond the money range fails the call.
                .Add("@PromM1", SqlDbType.Money).Value = m_iPromM1
                .Add("@PromM2", SqlDbType.Money).Value = m_iPromM2
                .Add("@PromM3", SqlDbType.Money).Value = m_iPromM3
                .Add("@PromCHR1", SqlDbType.VarChar).Value = m_sPromCHR1
                .Add("@PromCHR2", SqlDbType.VarChar).Value = m_sPromCHR2
                .Add("@PromCHR3", SqlDbType.VarChar).Value = m_sPromCHR3
            End With
            ' The function's own return variable is handed to cmmEnd, and nothing else in this
            ' method assigns PromptInfo, so the table the caller gets is whatever cmmEnd leaves in
            ' it.
            cmmEnd(PromptInfo, 1, 0)
        End Function
    End Class
End Module
