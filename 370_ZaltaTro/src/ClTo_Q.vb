' Wraps the QtRightInfo command. Cls_QtRightInfo keeps ten inputs in private fields behind plain
' properties. Its single method opens the command with cmmStar, adds every field to the inherited
' cmmdata under a matching parameter name, and passes its return variable to cmmEnd, which
' produces a DataTable. Para here is text rather than the Int16 Para of Cls_OpenCategory, so the
' two cannot be swapped.
Option Strict Off
Option Explicit On
Imports System.Web,System.Data,System.Data.SqlClient
Public Module ClTo_Q

    Public Class Cls_QtRightInfo : Inherits ClsAcNec

        ''' <summary>
        ''' Para is sent as varchar and is Nothing until a caller assigns it; no value is checked in
        ''' this class.
        ''' </summary>
        Private m_sPara As String
        Public Property Para() As String
            Get
                Para = m_sPara
            End Get
            Set(ByVal Value As String)
                m_sPara = Value
            End Set
        End Property
        ''' <summary>
        ''' Int32 ID sent as SQL Int.
        ''' </summary>
        Private m_iID As Int32
        Public Property ID() As Int32
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Int32)
                m_iID = Value
            End Set
        End Property
        ''' <summary>
        ''' Sequence is Int16 and sent as SmallInt, so both sides share the -32768 to 32767 range.
        ''' </summary>
        Private m_iSequence As Int16
        Public Property Sequence() As Int16
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Int16)
                m_iSequence = Value
            End Set
        End Property
        ''' <summary>
        ''' UID and RID are independent Int32 values, each with its own parameter.
        ''' </summary>
        Private m_iUID As Int32
        Public Property UID() As Int32
            Get
                UID = m_iUID
            End Get
            Set(ByVal Value As Int32)
                m_iUID = Value
            End Set
        End Property
        Private m_iRID As Int32
        Public Property RID() As Int32
            Get
                RID = m_iRID
            End Get
            Set(ByVal Value As Int32)
                m_iRID = Value
            End Set
        End Property
        ''' <summary>
        ''' OtRint1 and OtRint2 are generic Int32 slots sent as SQL Int, with no meaning assigned in
        ''' this class.
        ''' </summary>
        Private m_iOtRint1 As Int32
        Public Property OtRint1() As Int32
            Get
                OtRint1 = m_iOtRint1
            End Get
            Set(ByVal Value As Int32)
                m_iOtRint1 = Value
            End Set
        End Property
        Private m_iOtRint2 As Int32
        Public Property OtRint2() As Int32
            Get
                OtRint2 = m_iOtRint2
            End Get
            Set(ByVal Value As Int32)
                m_iOtRint2 = Value
            End Set
        End Property
        ''' <summary>
        ''' OtRCHR1 and OtRCHR2 are generic text slots sent as varchar with no size set, so each
        ''' size follows its value.
        ''' </summary>
        Private m_sOtRCHR1 As String
        Public Property OtRCHR1() As String
            Get
                OtRCHR1 = m_sOtRCHR1
            End Get
            Set(ByVal Value As String)
                m_sOtRCHR1 = Value
            End Set
        End Property
        Private m_sOtRCHR2 As String
        Public Property OtRCHR2() As String
            Get
                OtRCHR2 = m_sOtRCHR2
            End Get
            Set(ByVal Value As String)
                m_sOtRCHR2 = Value
            End Set
        End Property
        ''' <summary>
        ''' Description has no initializer here, so it stays Nothing until set, unlike the
        ''' empty-string defaults in Cls_PropDispInfo.
        ''' </summary>
        Private m_sDescription As String
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property

        ''' <summary>
        ''' cmmStar has to run before the parameters are added, because they go into cmmdata, which
        ''' cmmEnd then uses. Ten parameters are added in field order.
        ''' </summary>
        Public Function QtRightInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Call cmmStar(cnndata, "QtRightInfo")
            With cmmdata.Parameters
                .Add("@Para", SqlDbType.VarChar).Value = m_sPara
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@UID", SqlDbType.Int).Value = m_iUID
                .Add("@RID", SqlDbType.Int).Value = m_iRID
                .Add("@OtRint1", SqlDbType.Int).Value = m_iOtRint1
                .Add("@OtRint2", SqlDbType.Int).Value = m_iOtRint2
                .Add("@OtRCHR1", SqlDbType.VarChar).Value = m_sOtRCHR1
                .Add("@OtRCHR2", SqlDbType.VarChar).Value = m_sOtRCHR2
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' The DataTable reaches the caller through the function's own return variable, handed
            ' to cmmEnd with 1, 0 and 999.
            Call cmmEnd(QtRightInfo, 1, 0, 999)
        End Function

    End Class


End Module
