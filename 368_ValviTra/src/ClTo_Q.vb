Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.SqlClient
''' <summary>
''' Holds the values for one QtRightInfo call in private fields with read-write properties, then
''' sends them in QtRightInfo. QtRightInfo calls cmmStar with the connection and the name
''' "QtRightInfo", adds ten typed parameters to cmmdata in field order, and then calls cmmEnd.
''' Integer and Short fields that were never set go out as 0, while unset strings stay Nothing.
''' </summary>
Public Module ClTo_Q
    ''' <summary>
    ''' Sends ten named parameters to QtRightInfo on every call. The fields keep their values
    ''' between calls, so reusing an instance resends the earlier settings unless each one is reset.
    ''' </summary>
    Public Class Cls_QtRightInfo
        Inherits ClsAcNec


        Private m_sPara As String
        Public Property Para() As String
            Get
                Para = m_sPara
            End Get
            Set(ByVal value As String)
                m_sPara = value
            End Set
        End Property
        ''' <summary>
        ''' ID, UID and RID are Integers sent as Int. An unset value is 0 and is sent as 0.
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
        ''' Defaults to 0, so an unset Sequence is sent as 0.
        ''' </summary>
        Private m_iSequence As Short
        Public Property Sequence() As Short
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal value As Short)
                m_iSequence = value
            End Set
        End Property

        Private m_iUID As Integer
        Public Property UID() As Integer
            Get
                UID = m_iUID
            End Get
            Set(ByVal value As Integer)
                m_iUID = value
            End Set
        End Property

        Private m_iRID As Integer
        Public Property RID() As Integer
            Get
                RID = m_iRID
            End Get
            Set(ByVal value As Integer)
                m_iRID = value
            End Set
        End Property

        ''' <summary>
        ''' OtRint1 and OtRint2 are Integers sent as Int with the same range, so no value is cut
        ''' short.
        ''' </summary>
        Private m_iOtRint1 As Integer
        Public Property OtRint1() As Integer
            Get
                OtRint1 = m_iOtRint1
            End Get
            Set(ByVal value As Integer)
                m_iOtRint1 = value
            End Set
        End Property

        Private m_iOtRint2 As Integer
        Public Property OtRint2() As Integer
            Get
                OtRint2 = m_iOtRint2
            End Get
            Set(ByVal value As Integer)
                m_iOtRint2 = value
            End Set
        End Property

        ''' <summary>
        ''' OtRCHR1 and OtRCHR2 are sent as VarChar, each sized from its current string.
        ''' </summary>
        Private m_sOtRCHR1 As String
        Public Property OtRCHR1() As String
            Get
                OtRCHR1 = m_sOtRCHR1
            End Get
            Set(ByVal value As String)
                m_sOtRCHR1 = value
            End Set
        End Property

        Private m_sOtRCHR2 As String
        Public Property OtRCHR2() As String
            Get
                OtRCHR2 = m_sOtRCHR2
            End Get
            Set(ByVal value As String)
                m_sOtRCHR2 = value
            End Set
        End Property


        Private m_sDescription As String
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property

        ''' <summary>
        ''' The order matters: cmmStar runs first, then the ten Add calls fill cmmdata.Parameters,
        ''' then cmmEnd runs. Adding parameters before cmmStar would put them on a command that is
        ''' not the QtRightInfo one.
        ''' </summary>
        Public Function QtRightInfo(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "QtRightInfo")
            With cmmdata.Parameters
                ' Unset string fields are Nothing, and SqlClient leaves out a parameter whose
                ' Value is Nothing. The procedure then uses its default, or fails if it has none.
                .Add("@Para", SqlDbType.VarChar).Value = m_sPara
                .Add("@ID", SqlDbType.Int).Value = m_iID
                ' Sequence is Short and goes out as SmallInt, which has the same range, so no
                ' value overflows here.
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@UID", SqlDbType.Int).Value = m_iUID
                .Add("@RID", SqlDbType.Int).Value = m_iRID
                .Add("@OtRint1", SqlDbType.Int).Value = m_iOtRint1
                .Add("@OtRint2", SqlDbType.Int).Value = m_iOtRint2
                .Add("@OtRCHR1", SqlDbType.VarChar).Value = m_sOtRCHR1
                .Add("@OtRCHR2", SqlDbType.VarChar).Value = m_sOtRCHR2
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' QtRightInfo is given to cmmEnd as its own return variable and is not set anywhere
            ' else here, so the caller gets whatever cmmEnd leaves in it.
            cmmEnd(QtRightInfo, 1, 0)
        End Function

    End Class

End Module
