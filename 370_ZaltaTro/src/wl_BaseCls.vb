' Holds one record's field values and sends them, together with an action string, as typed
' parameters on a database command named HuiYiMembersInfo, which yields a DataTable. A caller sets
' Action and whichever data properties that action needs, then calls HuiYiMembersInfo with a
' connection. The inherited cmmStar, cmmdata and cmmEnd supply the command, its parameter
' collection and the final step. That is why cmmStar runs before any parameter is added and cmmEnd
' runs last. A separate designer-generated component class holds nothing but a container that it
' disposes.
Imports System.Data.SqlClient

Class ClassTo_H
    Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        ' MyClass.New runs first so that InitializeComponent has already created the components
        ' container before this instance is added to the caller's container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only the explicit Dispose path (disposing True) releases the contained components; the
        ' finalizer path skips them and only calls the base.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

End Class

Public Module ClTo_H
#Region "股东成员信息"
''' <summary>
''' Each instance keeps one set of values between calls, so values left from an earlier call are
''' sent again unless the caller overwrites them.
''' </summary>
Public Class Cls_HuiYiMembersInfo
    Inherits ClToMod.ClsAcNec
    Private m_sAction As String
    Private m_iID As Long
    Private m_iUID As Integer
    Private m_iLCID As Long
    Private m_sXingMing As String
    Private m_sXingBie As String
    Private m_sShenFenZheng As String
    ''' <summary>
    ''' An unset Date stays at Date.MinValue (0001-01-01). That still lies within the SQL date
    ''' range, so it is sent as a real date rather than as a missing value.
    ''' </summary>
    Private m_dChuShengriqi As Date
    Private m_sZhiWu As String
    Private m_sZhiCheng As String
    Private m_sLianXiDiZhi As String
    Private m_sYouZhengBianMa As String
    Private m_sLianXiDianHua As String
    Private m_sEmail As String
    Private m_sDescription As String

    Public Property Action() As String
        Get
            Action = m_sAction
        End Get
        Set(ByVal Value As String)
            m_sAction = Value
        End Set
    End Property
    Public Property ID() As Long
        Get
            ID = m_iID
        End Get
        Set(ByVal Value As Long)
            m_iID = Value
        End Set
    End Property
    Public Property UID() As Integer
        Get
            UID = m_iUID
        End Get
        Set(ByVal Value As Integer)
            m_iUID = Value
        End Set
    End Property
    Public Property LCID() As Long
        Get
            LCID = m_iLCID
        End Get
        Set(ByVal Value As Long)
            m_iLCID = Value
        End Set
    End Property
    Public Property XingMing() As String
        Get
            XingMing = m_sXingMing
        End Get
        Set(ByVal Value As String)
            m_sXingMing = Value
        End Set
    End Property
    Public Property XingBie() As String
        Get
            XingBie = m_sXingBie
        End Get
        Set(ByVal Value As String)
            m_sXingBie = Value
        End Set
    End Property
    Public Property ShenFenZheng() As String
        Get
            ShenFenZheng = m_sShenFenZheng
        End Get
        Set(ByVal Value As String)
            m_sShenFenZheng = Value
        End Set
    End Property
    Public Property ChuShengriqi() As Date
        Get
            ChuShengriqi = m_dChuShengriqi
        End Get
        Set(ByVal Value As Date)
            m_dChuShengriqi = Value
        End Set
    End Property
    Public Property ZhiWu() As String
        Get
            ZhiWu = m_sZhiWu
        End Get
        Set(ByVal Value As String)
            m_sZhiWu = Value
        End Set
    End Property
    Public Property ZhiCheng() As String
        Get
            ZhiCheng = m_sZhiCheng
        End Get
        Set(ByVal Value As String)
            m_sZhiCheng = Value
        End Set
    End Property
    Public Property LianXiDiZhi() As String
        Get
            LianXiDiZhi = m_sLianXiDiZhi
        End Get
        Set(ByVal Value As String)
            m_sLianXiDiZhi = Value
        End Set
    End Property
    Public Property YouZhengBianMa() As String
        Get
            YouZhengBianMa = m_sYouZhengBianMa
        End Get
        Set(ByVal Value As String)
            m_sYouZhengBianMa = Value
        End Set
    End Property
    Public Property LianXiDianHua() As String
        Get
            LianXiDianHua = m_sLianXiDianHua
        End Get
        Set(ByVal Value As String)
            m_sLianXiDianHua = Value
        End Set
    End Property
    Public Property Email() As String
        Get
            Email = m_sEmail
        End Get
        Set(ByVal Value As String)
            m_sEmail = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Description = m_sDescription
        End Get
        Set(ByVal Value As String)
            m_sDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' The result is never assigned in this method except by passing its own return variable to
    ''' cmmEnd. Any table other than Nothing can therefore only come through that call.
    ''' </summary>
    Public Function HuiYiMembersInfo(ByRef cnn As SqlConnection) As DataTable
        ' This must come first: it sets up cmmdata, which the With block below fills.
        Call cmmStar(cnn, "HuiYiMembersInfo")
        ' Every property is added on every call, whatever the Action is. ADO.NET sends no value
        ' for a parameter whose Value is Nothing, unlike DBNull.Value, so an unset string reaches
        ' the command as not supplied.
        With cmmdata.Parameters
            .Add("@Action", SqlDbType.VarChar).Value = m_sAction
            ' The parameter types follow the field widths: ID and LCID are Long and go as BigInt,
            ' while UID is Integer and goes as Int. For example, an ID of 5000000000 fits BigInt
            ' but would overflow Int.
            .Add("@ID", SqlDbType.BigInt).Value = m_iID
            .Add("@UID", SqlDbType.Int).Value = m_iUID
            .Add("@LCID", SqlDbType.BigInt).Value = m_iLCID

            ' No size is given, so ADO.NET takes each VarChar size from the length of the string
            ' actually assigned.
            .Add("@XingMing", SqlDbType.VarChar).Value = m_sXingMing
            .Add("@XingBie", SqlDbType.VarChar).Value = m_sXingBie
            .Add("@ShenFenZheng", SqlDbType.VarChar).Value = m_sShenFenZheng
            .Add("@ChuShengriqi", SqlDbType.Date).Value = m_dChuShengriqi
            .Add("@ZhiWu", SqlDbType.VarChar).Value = m_sZhiWu
            .Add("@ZhiCheng", SqlDbType.VarChar).Value = m_sZhiCheng
            .Add("@LianXiDiZhi", SqlDbType.VarChar).Value = m_sLianXiDiZhi
            .Add("@YouZhengBianMa", SqlDbType.VarChar).Value = m_sYouZhengBianMa
            .Add("@LianXiDianHua", SqlDbType.VarChar).Value = m_sLianXiDianHua
            .Add("@Email", SqlDbType.VarChar).Value = m_sEmail
            .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
        End With
        ' The arguments 1, 0 and 999 are passed to cmmEnd unchanged; their effect is decided
        ' there, not in this class.
        Call cmmEnd(HuiYiMembersInfo, 1, 0, 999)
    End Function

End Class
#End Region
End Module
