' Holds five parameter-carrier classes, each wrapping one command named after its single method.
' In every class the properties only store values in private fields. The method opens the command
' with cmmStar, adds one parameter to the inherited cmmdata for every field under the same name,
' and passes its own return variable to cmmEnd, which yields a DataTable. Because cmmdata is
' shared base-class state, the steps must run in that order: cmmStar, then the parameters, then
' cmmEnd. The two classes on ClsAcNec give cmmEnd three numbers, while the three on ClsAcNew give
' it two. Each class sends a text Action or Operation value alongside its keys.
Option Strict Off
Option Explicit On
Imports System.Web,System.Data,System.Data.SqlClient
Public Module ClTo_P

''' <summary>
''' Every field, set or not, is sent by PromptInfo, so a caller fills in only what the command needs
''' and the rest go out as 0, Nothing or the DateTime default.
''' </summary>
Public Class Cls_PromptInfo : Inherits ClsAcNec

    Private m_sAction As String

    '返回值=整数  '>0,出错信息ID   其它，出错信息ID
    '增加时，不能是相同的
    'C：修改时，由出错信息的ID，类型 得到唯一的ID
    'U：由出错信息的ID，类型 得到唯一的ID

    Public Property Action() As String
        Get
            Action = m_sAction
        End Get
        Set(ByVal Value As String)
            m_sAction = Value
        End Set
    End Property

    Private m_iID As Int32
    '操作员ID,RAdmin_Info的UID

    Public Property ID() As Int32
        Get
            ID = m_iID
        End Get
        Set(ByVal Value As Int32)
            m_iID = Value
        End Set
    End Property
    ''' <summary>
    ''' OperUID and AdminUID are separate Int32 values, each sent as SQL Int under its own parameter
    ''' name.
    ''' </summary>
    Private m_iOperUID As Int32
    Public Property OperUID() As Int32
        Get
            OperUID = m_iOperUID
        End Get
        Set(ByVal Value As Int32)
            m_iOperUID = Value
        End Set
    End Property
    Private m_iAdminUID As Int32
    Public Property AdminUID() As Int32
        Get
            AdminUID = m_iAdminUID
        End Get
        Set(ByVal Value As Int32)
            m_iAdminUID = Value
        End Set
    End Property
    Private m_sDecription As String 'varchar
    Public Property Decription() As String
        Get
            Decription = m_sDecription
        End Get
        Set(ByVal Value As String)
            m_sDecription = Value
        End Set
    End Property
    ''' <summary>
    ''' StartTime and EndTime go out as SQL datetime, whose range starts much later than the default
    ''' DateTime value. Callers therefore set both before PromptInfo.
    ''' </summary>
    Private m_dStartTime As DateTime
    Public Property StartTime() As DateTime
        Get
            StartTime = m_dStartTime
        End Get
        Set(ByVal Value As DateTime)
            m_dStartTime = Value
        End Set
    End Property
    Private m_dEndTime As DateTime
    Public Property EndTime() As DateTime
        Get
            EndTime = m_dEndTime
        End Get
        Set(ByVal Value As DateTime)
            m_dEndTime = Value
        End Set
    End Property
    ''' <summary>
    ''' Status is Int16 and is sent as SmallInt, so the .NET and SQL widths match.
    ''' </summary>
    Private m_iStatus As Int16 'smallint
    Public Property Status() As Int16
        Get
            Status = m_iStatus
        End Get
        Set(ByVal Value As Int16)
            m_iStatus = Value
        End Set
    End Property
    ''' <summary>
    ''' Promint1 to Promint3 are generic Int32 slots, each sent one to one as SQL Int; the class
    ''' gives them no meaning of its own.
    ''' </summary>
    Private m_iPromint1 As Int32 'int
    Public Property Promint1() As Int32
        Get
            Promint1 = m_iPromint1
        End Get
        Set(ByVal Value As Int32)
            m_iPromint1 = Value
        End Set
    End Property
    Private m_iPromint2 As Int32
    Public Property Promint2() As Int32
        Get
            Promint2 = m_iPromint2
        End Get
        Set(ByVal Value As Int32)
            m_iPromint2 = Value
        End Set
    End Property
    Private m_iPromint3 As Int32
    Public Property Promint3() As Int32
        Get
            Promint3 = m_iPromint3
        End Get
        Set(ByVal Value As Int32)
            m_iPromint3 = Value
        End Set
    End Property
    ''' <summary>
    ''' PromM1 to PromM3 are held as Double but sent as SQL money. Money keeps four decimal places,
    ''' so finer fractions do not reach the command.
    ''' </summary>
    Private m_iPromM1 As Double 'numeric
    Public Property PromM1() As Double
        Get
            PromM1 = m_iPromM1
        End Get
        Set(ByVal Value As Double)
            m_iPromM1 = Value
        End Set
    End Property
    Private m_iPromM2 As Double
    Public Property PromM2() As Double
        Get
            PromM2 = m_iPromM2
        End Get
        Set(ByVal Value As Double)
            m_iPromM2 = Value
        End Set
    End Property
    Private m_iPromM3 As Double
    Public Property PromM3() As Double
        Get
            PromM3 = m_iPromM3
        End Get
        Set(ByVal Value As Double)
            m_iPromM3 = Value
        End Set
    End Property


    ''' <summary>
    ''' PromCHR1 to PromCHR3 are varchar parameters with no size set, so each parameter's size
    ''' follows the length of the value assigned.
    ''' </summary>
    Private m_sPromCHR1 As String 'varchar
    Public Property PromCHR1() As String
        Get
            PromCHR1 = m_sPromCHR1
        End Get
        Set(ByVal Value As String)
            m_sPromCHR1 = Value
        End Set
    End Property
    Private m_sPromCHR2 As String 'varchar
    Public Property PromCHR2() As String
        Get
            PromCHR2 = m_sPromCHR2
        End Get
        Set(ByVal Value As String)
            m_sPromCHR2 = Value
        End Set
    End Property
    Private m_sPromCHR3 As String 'varchar
    Public Property PromCHR3() As String
        Get
            PromCHR3 = m_sPromCHR3
        End Get
        Set(ByVal Value As String)
            m_sPromCHR3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Seventeen parameters are added, one per field, in the same order the fields are declared
    ''' above.
    ''' </summary>
    Public Function PromptInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable

        Call cmmStar(cnndata, "PromptInfo")
        With cmmdata.Parameters
            .Add("@Action", SqlDbType.VarChar).Value = m_sAction
            .Add("@ID", SqlDbType.Int).Value = m_iID
            .Add("@OperUID", SqlDbType.Int).Value = m_iOperUID
            .Add("@AdminUID", SqlDbType.Int).Value = m_iAdminUID
            .Add("@Decription", SqlDbType.VarChar).Value = m_sDecription
            .Add("@StartTime", SqlDbType.DateTime).Value = m_dStartTime
            .Add("@EndTime", SqlDbType.DateTime).Value = m_dEndTime
            .Add("@Status", SqlDbType.SmallInt).Value = m_iStatus
            .Add("@Promint1", SqlDbType.Int).Value = m_iPromint1
            .Add("@Promint2", SqlDbType.Int).Value = m_iPromint2
            .Add("@Promint3", SqlDbType.Int).Value = m_iPromint3
            .Add("@PromM1", SqlDbType.Money).Value = m_iPromM1
            .Add("@PromM2", SqlDbType.Money).Value = m_iPromM2
            .Add("@PromM3", SqlDbType.Money).Value = m_iPromM3
            .Add("@PromCHR1", SqlDbType.VarChar).Value = m_sPromCHR1
            .Add("@PromCHR2", SqlDbType.VarChar).Value = m_sPromCHR2
            .Add("@PromCHR3", SqlDbType.VarChar).Value = m_sPromCHR3
        End With
        ' cmmEnd receives the return variable and the same 1, 0, 999 arguments used by the other
        ' ClsAcNec wrappers in this document.
        Call cmmEnd(PromptInfo, 1, 0, 999)
    End Function

End Class

'定制属性
Public Class Cls_PropDispInfo : Inherits ClsAcNec

    Private m_sOperation As String = "Get"
    Public Property Operation() As String
        Get
            Operation = m_sOperation
        End Get
        Set(ByVal Value As String)
            m_sOperation = Value
        End Set
    End Property
    ''' <summary>
    ''' ID is Int64 here and sent as BigInt, unlike the Int32 ID in Cls_PromptInfo.
    ''' </summary>
    Private m_iID As Int64
    Public Property ID() As Int64
        Get
            ID = m_iID
        End Get
        Set(ByVal Value As Int64)
            m_iID = Value
        End Set
    End Property
    Private m_iSeq As Int16
    Public Property Seq() As Int16
        Get
            Seq = m_iSeq
        End Get
        Set(ByVal Value As Int16)
            m_iSeq = Value
        End Set
    End Property
    ''' <summary>
    ''' SorO is Int16 but sent as TinyInt, so only 0 to 255 can be passed.
    ''' </summary>
    Private m_iSorO As Int16
    Public Property SorO() As Int16
        Get
            SorO = m_iSorO
        End Get
        Set(ByVal Value As Int16)
            m_iSorO = Value
        End Set
    End Property
    ''' <summary>
    ''' DispName, FieldName and Description start as empty strings, so these parameters carry a
    ''' string even when the caller never sets them.
    ''' </summary>
    Private m_sDispName As String = ""
    Public Property DispName() As String
        Get
            DispName = m_sDispName
        End Get
        Set(ByVal Value As String)
            m_sDispName = Value
        End Set
    End Property
    Private m_sFieldName As String = ""
    Public Property FieldName() As String
        Get
            FieldName = m_sFieldName
        End Get
        Set(ByVal Value As String)
            m_sFieldName = Value
        End Set
    End Property
    ''' <summary>
    ''' DefDisp follows the same Int16-to-TinyInt rule as SorO: values must stay within 0 to 255.
    ''' </summary>
    Private m_iDefDisp As Int16
    Public Property DefDisp() As Int16
        Get
            DefDisp = m_iDefDisp
        End Get
        Set(ByVal Value As Int16)
            m_iDefDisp = Value
        End Set
    End Property
    Private m_sDescription As String = ""
    Public Property Description() As String
        Get
            Description = m_sDescription
        End Get
        Set(ByVal Value As String)
            m_sDescription = Value
        End Set
    End Property
    ''' <summary>
    ''' Eight parameters are sent, in declaration order, under names matching the properties.
    ''' </summary>
    Public Function PropDispInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "PropDispInfo")
        With cmmdata.Parameters
            .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
            .Add("@ID", SqlDbType.BigInt).Value = m_iID
            .Add("@Seq", SqlDbType.SmallInt).Value = m_iSeq
            .Add("@SorO", SqlDbType.TinyInt).Value = m_iSorO
            .Add("@DispName", SqlDbType.VarChar).Value = m_sDispName
            .Add("@FieldName", SqlDbType.VarChar).Value = m_sFieldName
            .Add("@DefDisp", SqlDbType.TinyInt).Value = m_iDefDisp
            .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
        End With
        Call cmmEnd(PropDispInfo, 1, 0, 999)
    End Function

End Class

'绑定表与表单的连接
Public Class Cls_ProcessMcDInfo : Inherits ClsAcNew
    ''' <summary>
    ''' Unlike Cls_PropDispInfo, Operation has no default here and is Nothing until it is set.
    ''' </summary>
    Private m_sOperation As String
    Public Property Operation() As String
        Get
            Operation = m_sOperation
        End Get
        Set(ByVal Value As String)
            m_sOperation = Value
        End Set
    End Property
    ''' <summary>
    ''' PMcDID, PMMID and PMFcID are all Int64 and go out as BigInt, so any Int64 value fits without
    ''' narrowing.
    ''' </summary>
    Private m_iPMcDID As Int64
    Public Property PMcDID() As Int64
        Get
            PMcDID = m_iPMcDID
        End Get
        Set(ByVal Value As Int64)
            m_iPMcDID = Value
        End Set
    End Property
    Private m_iPMMID As Int64
    Public Property PMMID() As Int64
        Get
            PMMID = m_iPMMID
        End Get
        Set(ByVal Value As Int64)
            m_iPMMID = Value
        End Set
    End Property
    Private m_iPMFcID As Int64
    Public Property PMFcID() As Int64
        Get
            PMFcID = m_iPMFcID
        End Get
        Set(ByVal Value As Int64)
            m_iPMFcID = Value
        End Set
    End Property

    ''' <summary>
    ''' This class inherits from ClsAcNew, and cmmEnd gets only 1 and 0 here.
    ''' </summary>
    Public Function ProcessMcDInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "ProcessMcDInfo")
        With cmmdata.Parameters
            .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
            .Add("@PMcDID", SqlDbType.BigInt).Value = m_iPMcDID
            .Add("@PMMID", SqlDbType.BigInt).Value = m_iPMMID
            .Add("@PMFcID", SqlDbType.BigInt).Value = m_iPMFcID
        End With
        Call cmmEnd(ProcessMcDInfo, 1, 0)
    End Function

End Class
'process model form info
Public Class Cls_ProcessModelFormInfo : Inherits ClsAcNew
    Private m_sOperation As String
    Public Property Operation() As String
        Get
            Operation = m_sOperation
        End Get
        Set(ByVal Value As String)
            m_sOperation = Value
        End Set
    End Property
    Private m_iPMFID As Int64
    Public Property PMFID() As Int64
        Get
            PMFID = m_iPMFID
        End Get
        Set(ByVal Value As Int64)
            m_iPMFID = Value
        End Set
    End Property
    Private m_iPMID As Int64
    Public Property PMID() As Int64
        Get
            PMID = m_iPMID
        End Get
        Set(ByVal Value As Int64)
            m_iPMID = Value
        End Set
    End Property
    Private m_sDescription As String = ""
    Public Property Description() As String
        Get
            Description = m_sDescription
        End Get
        Set(ByVal Value As String)
            m_sDescription = Value
        End Set
    End Property
    ''' <summary>
    ''' Size is sent exactly as assigned and is not computed from Content, so the caller keeps the
    ''' two consistent.
    ''' </summary>
    Private m_iSize As Int64
    Public Property Size() As Int64
        Get
            Size = m_iSize
        End Get
        Set(ByVal Value As Int64)
            m_iSize = Value
        End Set
    End Property
    ''' <summary>
    ''' Content holds raw bytes and goes out as an Image parameter. It is Nothing until assigned.
    ''' </summary>
    Private m_fContent() As Byte
    Public Property Content() As Byte()
        Get
            Content = m_fContent
        End Get
        Set(ByVal Value As Byte())
            m_fContent = Value
        End Set
    End Property

    ''' <summary>
    ''' Six parameters are sent in declaration order, including the byte array. The DataTable comes
    ''' back through the return variable handed to cmmEnd.
    ''' </summary>
    Public Function ProcessModelFormInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "ProcessModelFormInfo")
        With cmmdata.Parameters
            .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
            .Add("@PMFID", SqlDbType.BigInt).Value = m_iPMFID
            .Add("@PMID", SqlDbType.BigInt).Value = m_iPMID
            .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            .Add("@Size", SqlDbType.BigInt).Value = m_iSize
            .Add("@Content", SqlDbType.Image).Value = m_fContent
        End With
        Call cmmEnd(ProcessModelFormInfo, 1, 0)
    End Function
End Class
'process modle form control info
Public Class Cls_ProcessModelFormControlInfo : Inherits ClsAcNew
    Private m_sOperation As String
    Public Property Operation() As String
        Get
            Operation = m_sOperation
        End Get
        Set(ByVal Value As String)
            m_sOperation = Value
        End Set
    End Property
    Private m_iPMFcID As Int64
    Public Property PMFcID() As Int64
        Get
            PMFcID = m_iPMFcID
        End Get
        Set(ByVal Value As Int64)
            m_iPMFcID = Value
        End Set
    End Property
    Private m_iPMFID As Int64
    Public Property PMFID() As Int64
        Get
            PMFID = m_iPMFID
        End Get
        Set(ByVal Value As Int64)
            m_iPMFID = Value
        End Set
    End Property
    ''' <summary>
    ''' Sequence is Int16 and sent as SmallInt, so it covers -32768 to 32767.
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
    Private m_sName As String
    Public Property Name() As String
        Get
            Name = m_sName
        End Get
        Set(ByVal Value As String)
            m_sName = Value
        End Set
    End Property
    ''' <summary>
    ''' OfType is a SmallInt code sent unchanged; the class gives its values no meaning.
    ''' </summary>
    Private m_iOfType As Int16
    Public Property OfType() As Int16
        Get
            OfType = m_iOfType
        End Get
        Set(ByVal Value As Int16)
            m_iOfType = Value
        End Set
    End Property
    ''' <summary>
    ''' Only SubItems and Description start as empty strings. Name, Value and CanWrite are Nothing
    ''' until assigned.
    ''' </summary>
    Private m_sSubItems As String = ""
    Public Property SubItems() As String
        Get
            SubItems = m_sSubItems
        End Get
        Set(ByVal Value As String)
            m_sSubItems = Value
        End Set
    End Property
    ''' <summary>
    ''' Inside the setter, the parameter is also named Value and shadows the property. The
    ''' assignment therefore stores the incoming argument in m_sValue.
    ''' </summary>
    Private m_sValue As String
    Public Property Value() As String
        Get
            Value = m_sValue
        End Get
        Set(ByVal Value As String)
            m_sValue = Value
        End Set
    End Property
    ''' <summary>
    ''' CanWrite is a string, not a Boolean, and is sent as varchar exactly as given.
    ''' </summary>
    Private m_sCanWrite As String
    Public Property CanWrite() As String
        Get
            CanWrite = m_sCanWrite
        End Get
        Set(ByVal Value As String)
            m_sCanWrite = Value
        End Set
    End Property
    Private m_sDescription As String = ""
    Public Property Description() As String
        Get
            Description = m_sDescription
        End Get
        Set(ByVal Value As String)
            m_sDescription = Value
        End Set
    End Property
    ''' <summary>
    ''' All ten fields are sent as parameters in declaration order, and cmmEnd gets the return
    ''' variable with 1 and 0.
    ''' </summary>
    Public Function ProcessModelFormControlInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "ProcessModelFormControlInfo")
        With cmmdata.Parameters
            .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
            .Add("@PMFcID", SqlDbType.BigInt).Value = m_iPMFcID
            .Add("@PMFID", SqlDbType.BigInt).Value = m_iPMFID
            .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
            .Add("@Name", SqlDbType.VarChar).Value = m_sName
            .Add("@OfType", SqlDbType.SmallInt).Value = m_iOfType
            .Add("@SubItems", SqlDbType.VarChar).Value = m_sSubItems
            .Add("@Value", SqlDbType.VarChar).Value = m_sValue
            .Add("@CanWrite", SqlDbType.VarChar).Value = m_sCanWrite
            .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
        End With
        Call cmmEnd(ProcessModelFormControlInfo, 1, 0)
    End Function
End Class
End Module
