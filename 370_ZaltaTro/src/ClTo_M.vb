' Wraps a set of stored procedures in small parameter classes. Callers set a class's properties
' first and then call its method, which always runs in the same order: it calls cmmStar with the
' connection and a procedure-name constant, adds each field to cmmData.Parameters with an explicit
' SQL Server type, and passes its own return variable to cmmEnd. Cls_Mail_Attach_Append and
' Cls_MenuRight also rewrite m_sPassword before cmmStar by adding ",###" and a value after
' Password. Cls_MenuRight keeps the previous result table between calls and uses it to drop rows
' from the next result. NewClear empties that stored table.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient '2003 system.data.oledb
Imports ClToMod

Public Module ClTo_M
#Region "..Cls_Mail_Attach_Append"
    '==================================================
    '类名：Mail Attach Append
    '作用：MailAttachAppend

    Public Class Cls_Mail_Attach_Append : Inherits ClsAcNec
#Region "Public Parameters"
        ''' <summary>
        ''' Batch, Para and OldBatch go straight out as SmallInt parameters, so the Short field type
        ''' already matches the server range of -32768 to 32767.
        ''' </summary>
        Private m_iBatch As Short
        Private m_iPara As Short
        ''' <summary>
        ''' OtCID is never sent as a procedure parameter. Its only effect is the suffix it adds to
        ''' m_sPassword in Mail_Attach_Append, and only when it is greater than zero.
        ''' </summary>
        Private m_iOtCID As Int32
        Private m_iOldBatch As Short

        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property

        Public Property Para() As Short
            Get
                Return m_iPara
            End Get
            Set(ByVal Value As Short)
                m_iPara = Value
            End Set
        End Property

        Public Property OtCID() As Int32
            Get
                Return m_iOtCID
            End Get
            Set(ByVal Value As Int32)
                m_iOtCID = Value
            End Set
        End Property

        Public Property OldBatch() As Short
            Get
                Return m_iOldBatch
            End Get
            Set(ByVal Value As Short)
                m_iOldBatch = Value
            End Set
        End Property


#End Region

#Region "Public Method"
        '类方法：(保存) Mail Attach Append.
        Public Function Mail_Attach_Append(ByVal cnndata As SqlConnection) As DataTable
            ' Only a positive OtCID takes this branch. For example, OtCID 15 sets m_sPassword to
            ' Password followed by ",###15". With 0 or a negative value the line is skipped and
            ' m_sPassword is not touched here.
            If m_iOtCID > 0 Then m_sPassword = Password & ",###" & m_iOtCID
            Const ProcName As String = "Mail_Attach_Append"
            ' The password step above comes before cmmStar, and the parameters come after it.
            ' Every method in this module keeps this order, then ends with cmmEnd.
            cmmStar(cnndata, ProcName)

            With cmmData.Parameters
                ' These parameter names must match the procedure's declared names exactly, because
                ' they are added by name.
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Para", SqlDbType.SmallInt).Value = m_iPara
                .Add("@OldBatch", SqlDbType.SmallInt).Value = m_iOldBatch
            End With

            ' The function name here stands for the return variable of Mail_Attach_Append, so the
            ' caller receives whatever cmmEnd leaves in it.
            cmmEnd(Mail_Attach_Append, 1, 0, 999)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MailFcDInfo"
    '==================================================
    '类名：MailFcDInfo
    '作用：MailFcDInfo

    Public Class Cls_MailFcDInfo : Inherits ClsAcNew
#Region "Public Parameters"
        Private m_sOperation As String
        Private m_iMailfcDID As Int64
        Private m_iMailID As Int64
        Private m_iMFcID As Int64

        Public Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
            End Set
        End Property

        Public Property MailfcDID() As Int64
            Get
                Return m_iMailfcDID
            End Get
            Set(ByVal Value As Int64)
                m_iMailfcDID = Value
            End Set
        End Property

        Public Property MailID() As Int64
            Get
                Return m_iMailID
            End Get
            Set(ByVal Value As Int64)
                m_iMailID = Value
            End Set
        End Property

        Public Property MFcID() As Int64
            Get
                Return m_iMFcID
            End Get
            Set(ByVal Value As Int64)
                m_iMFcID = Value
            End Set
        End Property


#End Region

#Region "Public Method"
        '类方法：(保存) MailFcDInfo.
        Public Function MailFcDInfo(ByRef cnndata As SqlConnection) As DataTable
            Const ProcName As String = "MailFcDInfo"
            ' The procedure name is a local constant, so each class is tied to exactly one
            ' procedure, and the constant is the only place that names it.
            cmmStar(cnndata, ProcName)

            With cmmData.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                ' All three IDs are Int64 on the class side and BigInt on the server side, so no
                ' narrowing happens between property and parameter.
                .Add("@MailfcDID", SqlDbType.BigInt).Value = m_iMailfcDID
                .Add("@MailID", SqlDbType.BigInt).Value = m_iMailID
                .Add("@MFcID", SqlDbType.BigInt).Value = m_iMFcID
            End With

            ' This call passes only two numbers to cmmEnd, not the three-number form used by
            ' Mail_Attach_Append. The caller gets whatever cmmEnd leaves in MailFcDInfo.
            cmmEnd(MailFcDInfo, 1, 0)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MailFormControlInfo"
    '==================================================
    '类名：MailFormControlInfo
    '作用：MailFormControlInfo

    Public Class Cls_MailFormControlInfo : Inherits ClsAcNec
#Region "Public Parameters"
        ''' <summary>
        ''' Operation is passed through unchanged as a VarChar. Nothing in this class branches on
        ''' it, so any choice it makes is made by the procedure.
        ''' </summary>
        Private m_sOperation As String
        Private m_iMFcID As Int64
        Private m_iMailFID As Int64
        ''' <summary>
        ''' Sequence and OfType are Short and are sent as SmallInt, so their valid range is exactly
        ''' the Short range.
        ''' </summary>
        Private m_iSequence As Short
        Private m_sName As String
        Private m_iOfType As Short
        ''' <summary>
        ''' SubItems and Description start as an empty string rather than Nothing, so callers may
        ''' leave them unset. Name, Value and CanWrite have no initializer and start as Nothing.
        ''' </summary>
        Private m_sSubItems As String = ""
        Private m_sValue As String
        Private m_sCanWrite As String
        Private m_sDescription As String = ""

        Public Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
            End Set
        End Property

        Public Property MFcID() As Int64
            Get
                Return m_iMFcID
            End Get
            Set(ByVal Value As Int64)
                m_iMFcID = Value
            End Set
        End Property

        Public Property MailFID() As Int64
            Get
                Return m_iMailFID
            End Get
            Set(ByVal Value As Int64)
                m_iMailFID = Value
            End Set
        End Property

        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return m_sName
            End Get
            Set(ByVal Value As String)
                m_sName = Value
            End Set
        End Property

        Public Property OfType() As Short
            Get
                Return m_iOfType
            End Get
            Set(ByVal Value As Short)
                m_iOfType = Value
            End Set
        End Property

        Public Property SubItems() As String
            Get
                Return m_sSubItems
            End Get
            Set(ByVal Value As String)
                m_sSubItems = Value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return m_sValue
            End Get
            Set(ByVal Value As String)
                m_sValue = Value
            End Set
        End Property

        Public Property CanWrite() As String
            Get
                Return m_sCanWrite
            End Get
            Set(ByVal Value As String)
                m_sCanWrite = Value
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


#End Region

#Region "Public Method"
        '类方法：(保存) MailFormControlInfo.
        Public Function MailFormControlInfo(ByRef cnndata As SqlConnection) As DataTable
            Const ProcName As String = "MailFormControlInfo"
            cmmStar(cnndata, ProcName)

            With cmmData.Parameters
                ' All ten fields are sent on every call, whatever the Operation. A caller that
                ' fills only some of them still passes defaults for the rest: 0 for numbers, and
                ' Nothing or "" for strings.
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@MFcID", SqlDbType.BigInt).Value = m_iMFcID
                .Add("@MailFID", SqlDbType.BigInt).Value = m_iMailFID
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@OfType", SqlDbType.SmallInt).Value = m_iOfType
                .Add("@SubItems", SqlDbType.VarChar).Value = m_sSubItems
                .Add("@Value", SqlDbType.VarChar).Value = m_sValue
                .Add("@CanWrite", SqlDbType.VarChar).Value = m_sCanWrite
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With

            ' The result comes back through the MailFormControlInfo return variable that cmmEnd
            ' receives here.
            cmmEnd(MailFormControlInfo, 1, 0, 999)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MailFormInfo"
    '==================================================
    '类名：MailFormInfo
    '作用：MailFormInfo

    Public Class Cls_MailFormInfo : Inherits ClsAcNec
#Region "Public Parameters"
        Private m_sOperation As String
        Private m_iMailID As Int64
        Private m_iMailFID As Int64
        ''' <summary>
        ''' Description starts as an empty string, so the procedure gets a string even if the caller
        ''' never sets it.
        ''' </summary>
        Private m_sDescription As String = ""
        ''' <summary>
        ''' Size is set independently of Content. Nothing here derives it from the array length, so
        ''' the caller keeps the two consistent.
        ''' </summary>
        Private m_iSize As Int64
        ''' <summary>
        ''' Content holds raw bytes. Assigning the property stores the caller's array reference, so
        ''' later changes to that array by the caller show up here too.
        ''' </summary>
        Private m_fContent() As Byte

        Public Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
            End Set
        End Property

        Public Property MailID() As Int64
            Get
                Return m_iMailID
            End Get
            Set(ByVal Value As Int64)
                m_iMailID = Value
            End Set
        End Property

        Public Property MailFID() As Int64
            Get
                Return m_iMailFID
            End Get
            Set(ByVal Value As Int64)
                m_iMailFID = Value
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

        Public Property Size() As Int64
            Get
                Return m_iSize
            End Get
            Set(ByVal Value As Int64)
                m_iSize = Value
            End Set
        End Property

        Public Property Content() As Byte()
            Get
                Return m_fContent
            End Get
            Set(ByVal Value() As Byte)
                m_fContent = Value
            End Set
        End Property


#End Region

#Region "Public Method"
        '类方法：(保存) MailFormInfo.
        Public Function MailFormInfo(ByRef cnndata As SqlConnection) As DataTable
            Const ProcName As String = "MailFormInfo"
            cmmStar(cnndata, ProcName)

            With cmmData.Parameters
                ' Operation, the two IDs, Description and Size are sent as they are. Only Content
                ' gets special handling for a missing value.
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@MailID", SqlDbType.BigInt).Value = m_iMailID
                .Add("@MailFID", SqlDbType.BigInt).Value = m_iMailFID
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@Size", SqlDbType.BigInt).Value = m_iSize
                ' A Nothing Content becomes DBNull.Value, so the procedure receives SQL NULL
                ' instead of an empty image. IIf evaluates both branches, which does no harm here
                ' because both are plain values.
                .Add("@Content", SqlDbType.Image).Value = IIf(m_fContent Is Nothing, DBNull.Value, m_fContent)
            End With

            ' The DataTable returned to the caller is whatever cmmEnd leaves in MailFormInfo.
            cmmEnd(MailFormInfo, 1, 0, 999)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MailToFiles"
    '==================================================
    '类名：Mail To Files
    '作用：MailToFiles

    Public Class Cls_MailToFiles : Inherits ClsAcNec
#Region "Public Parameters"
        ''' <summary>
        ''' The field is Int32 but the property is Short. The setter widens, and the getter narrows
        ''' back with CShort. Because only Short values can be stored through the setter, the
        ''' narrowing cannot overflow.
        ''' </summary>
        Private m_iBatch As Int32

        Public Property Batch() As Short
            Get
                Return CShort(m_iBatch)
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property


#End Region

#Region "Public Method"
        '类方法：(保存) Mail To Files.
        Public Function MailToFiles(ByVal cnndata As SqlConnection) As Int32
            ' MailToFiles returns Int32, not DataTable, so the return variable handed to cmmEnd
            ' below is an Int32.
            Const ProcName As String = "MailToFiles"
            cmmStar(cnndata, ProcName)

            ' The Int32 field is sent as SmallInt. This fits because the property only ever stores
            ' values within the Short range.
            cmmData.Parameters.Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
            cmmEnd(MailToFiles, 1, 0)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MailToInbox"
    '==================================================
    '类名：Mail To Inbox
    '作用：MailToInbox

    Public Class Cls_MailToInbox : Inherits ClsAcNec
#Region "Public Parameters"
        ''' <summary>
        ''' Batch is the only input. The class sends it as a single SmallInt parameter.
        ''' </summary>
        Private m_iBatch As Short

        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property
#End Region

#Region "Public Method"
        '类方法：(保存) Mail To Inbox.
        Public Function MailToInbox(ByVal cnndata As SqlConnection) As DataTable
            ' The constant passed to cmmStar is MailToCatalog, not the class or method name, so
            ' the @Batch parameter below must match that procedure's signature.
            Const ProcName As String = "MailToCatalog"
            cmmStar(cnndata, ProcName)
            cmmData.Parameters.Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
            ' The result comes back through the MailToInbox return variable passed to cmmEnd.
            cmmEnd(MailToInbox, 1, 0, 999)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MMembersInfo"
    '==================================================
    '类名：MMembersInfo
    '作用：MMembersInfo

    Public Class Cls_MMembersInfo : Inherits ClsAcNew
#Region "Public Parameters"
        ''' <summary>
        ''' ID and MID are Int64 and are sent as BigInt. MUID is Int32 and is sent as Int. Sequence
        ''' is Short and is sent as SmallInt, so each property type matches its parameter's range.
        ''' </summary>
        Private m_sAction As String
        Private m_iID As Int64
        Private m_iMID As Int64
        Private m_iSequence As Short
        Private m_iMUID As Int32
        ''' <summary>
        ''' Description has no initializer here, unlike in the form classes, so an unset Description
        ''' is sent as Nothing.
        ''' </summary>
        Private m_sDescription As String

        Public Property Action() As String
            Get
                Return m_sAction
            End Get
            Set(ByVal Value As String)
                m_sAction = Value
            End Set
        End Property

        Public Property ID() As Int64
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Int64)
                m_iID = Value
            End Set
        End Property

        Public Property MID() As Int64
            Get
                Return m_iMID
            End Get
            Set(ByVal Value As Int64)
                m_iMID = Value
            End Set
        End Property

        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property

        Public Property MUID() As Int32
            Get
                Return m_iMUID
            End Get
            Set(ByVal Value As Int32)
                m_iMUID = Value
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


#End Region

#Region "Public Method"
        '类方法：(保存) MMembersInfo.
        Public Function MMembersInfo(ByVal cnndata As SqlConnection) As DataTable
            Const ProcName As String = "MMembersInfo"
            cmmStar(cnndata, ProcName)

            With cmmData.Parameters
                ' Action is sent as a VarChar with every other field. This method has no branching
                ' of its own.
                .Add("@Action", SqlDbType.VarChar).Value = m_sAction
                .Add("@ID", SqlDbType.BigInt).Value = m_iID
                .Add("@MID", SqlDbType.BigInt).Value = m_iMID
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@MUID", SqlDbType.Int).Value = m_iMUID
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With

            ' Callers get the DataTable that cmmEnd leaves in MMembersInfo.
            cmmEnd(MMembersInfo, 1, 0)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MoveCatalog"
    '==================================================
    '类名：MoveCatalog
    '作用：MoveCatalog

    Public Class Cls_MoveCatalog : Inherits ClsAcNew
#Region "Public Parameters"
        ''' <summary>
        ''' The server and database names are optional. A Nothing value is turned into SQL NULL when
        ''' the parameters are built.
        ''' </summary>
        Private m_sFromServerName As String
        Private m_sFromDatabaseName As String
        Private m_iFromCID As Int32
        Private m_iToCID As Int32
        ''' <summary>
        ''' State is held as Short but sent as TinyInt, so only values from 0 to 255 fit the server
        ''' type.
        ''' </summary>
        Private m_iState As Short

        Public Property FromServerName() As String
            Get
                Return m_sFromServerName
            End Get
            Set(ByVal Value As String)
                m_sFromServerName = Value
            End Set
        End Property

        Public Property FromDatabaseName() As String
            Get
                Return m_sFromDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sFromDatabaseName = Value
            End Set
        End Property

        Public Property FromCID() As Int32
            Get
                Return m_iFromCID
            End Get
            Set(ByVal Value As Int32)
                m_iFromCID = Value
            End Set
        End Property

        Public Property ToCID() As Int32
            Get
                Return m_iToCID
            End Get
            Set(ByVal Value As Int32)
                m_iToCID = Value
            End Set
        End Property

        Public Property State() As Short
            Get
                Return m_iState
            End Get
            Set(ByVal Value As Short)
                m_iState = Value
            End Set
        End Property


#End Region

#Region "Public Method"
        '类方法：(保存) MoveCatalog.
        Public Function MoveCatalog(ByRef cnndata As SqlConnection) As DataTable
            Const ProcName As String = "MoveCatalog"
            cmmStar(cnndata, ProcName)

            With cmmData.Parameters
                ' A Nothing name becomes DBNull.Value so the procedure sees NULL. An empty string
                ' is not converted and is sent as an empty VarChar.
                .Add("@FromServerName", SqlDbType.VarChar).Value = IIf(m_sFromServerName Is Nothing, DBNull.Value, m_sFromServerName)
                .Add("@FromDatabaseName", SqlDbType.VarChar).Value = IIf(m_sFromDatabaseName Is Nothing, DBNull.Value, m_sFromDatabaseName)
                ' The properties are called FromCID and ToCID, but the parameters are named
                ' @FromID and @ToID. Only the parameter names have to match the procedure.
                .Add("@FromID", SqlDbType.Int).Value = m_iFromCID
                .Add("@ToID", SqlDbType.Int).Value = m_iToCID
                ' TinyInt holds 0 to 255, so a State outside that range does not fit the server
                ' type even though Short accepts it.
                .Add("@State", SqlDbType.TinyInt).Value = m_iState
            End With

            cmmEnd(MoveCatalog, 1, 0)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MoveCatalogInFolder"
    '==================================================
    '类名：MoveCatalogInFolder
    '作用：MoveCatalogInFolder

    Public Class Cls_MoveCatalogInFolder : Inherits ClsAcNew
#Region "Public Parameters"
        ''' <summary>
        ''' The two Int32 fields are the only inputs and go out as Int parameters under the same
        ''' names.
        ''' </summary>
        Private m_iID As Int32
        Private m_iToID As Int32

        Public Property ID() As Int32
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Int32)
                m_iID = Value
            End Set
        End Property

        Public Property ToID() As Int32
            Get
                Return m_iToID
            End Get
            Set(ByVal Value As Int32)
                m_iToID = Value
            End Set
        End Property


#End Region

#Region "Public Method"
        '类方法：(保存) MoveCatalogInFolder.
        Public Function MoveCatalogInFolder(ByRef cnndata As SqlConnection) As Int32
            ' This method returns Int32, so the return variable given to cmmEnd is an Int32, not a
            ' DataTable.
            Const ProcName As String = "MoveCatalogInFolder"
            cmmStar(cnndata, ProcName)

            cmmData.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID
            cmmData.Parameters.Add("@ToID", SqlDbType.Int).Value = m_iToID

            ' The Int32 the caller receives is whatever cmmEnd leaves in MoveCatalogInFolder.
            cmmEnd(MoveCatalogInFolder, 1, 0)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MRecordInfo"
    '==================================================
    '类名：MRecordInfo
    '作用：MRecordInfo

    Public Class Cls_MRecordInfo : Inherits ClsAcNew
#Region "Public Parameters"
        Private m_sAction As String
        ''' <summary>
        ''' CRID and MID are Int64 and are sent as BigInt. SenderUID and TargetUID are Int32 and are
        ''' sent as Int.
        ''' </summary>
        Private m_iCRID As Int64
        Private m_iMID As Int64
        Private m_sMName As String
        Private m_iSenderUID As Int32
        Private m_iTargetUID As Int32
        Private m_sSuffix As String
        ''' <summary>
        ''' Only Description has an initializer. The other strings start as Nothing if the caller
        ''' does not set them.
        ''' </summary>
        Private m_sDescription As String = ""

        Public Property Action() As String
            Get
                Return m_sAction
            End Get
            Set(ByVal Value As String)
                m_sAction = Value
            End Set
        End Property

        Public Property CRID() As Int64
            Get
                Return m_iCRID
            End Get
            Set(ByVal Value As Int64)
                m_iCRID = Value
            End Set
        End Property

        Public Property MID() As Int64
            Get
                Return m_iMID
            End Get
            Set(ByVal Value As Int64)
                m_iMID = Value
            End Set
        End Property

        Public Property MName() As String
            Get
                Return m_sMName
            End Get
            Set(ByVal Value As String)
                m_sMName = Value
            End Set
        End Property

        Public Property SenderUID() As Int32
            Get
                Return m_iSenderUID
            End Get
            Set(ByVal Value As Int32)
                m_iSenderUID = Value
            End Set
        End Property

        Public Property TargetUID() As Int32
            Get
                Return m_iTargetUID
            End Get
            Set(ByVal Value As Int32)
                m_iTargetUID = Value
            End Set
        End Property

        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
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
#End Region

#Region "Public Method"
        '类方法：(保存) MRecordInfo.
        Public Function MRecordInfo(ByRef cnndata As SqlConnection) As DataTable
            Const ProcName As String = "MRecordInfo"
            cmmStar(cnndata, ProcName)

            With cmmData.Parameters
                ' All eight fields are sent on every call, whatever Action holds.
                .Add("@Action", SqlDbType.VarChar).Value = m_sAction
                .Add("@CRID", SqlDbType.BigInt).Value = m_iCRID
                .Add("@MID", SqlDbType.BigInt).Value = m_iMID
                .Add("@MName", SqlDbType.VarChar).Value = m_sMName
                .Add("@SenderUID", SqlDbType.Int).Value = m_iSenderUID
                .Add("@TargetUID", SqlDbType.Int).Value = m_iTargetUID
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With

            ' The DataTable result comes back through the MRecordInfo return variable.
            cmmEnd(MRecordInfo, 1, 0)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MRoomInfo"
    '==================================================
    '类名：MRoomInfo
    '作用：MRoomInfo

    Public Class Cls_MRoomInfo : Inherits ClsAcNec
#Region "Public Parameters"
        Private m_sAction As String
        Private m_iMID As Int32
        Private m_sMName As String
        ''' <summary>
        ''' StartDate and EndDate are strings despite their prefix, and they are sent as VarChar.
        ''' The procedure receives whatever text format the caller writes, because nothing here
        ''' parses or checks it.
        ''' </summary>
        Private m_dStartDate As String
        Private m_dEndDate As String
        Private m_iAllowAnyOne As Short
        Private m_iIsEnable As Short
        ''' <summary>
        ''' MNews is held as a byte array and sent as an Image parameter.
        ''' </summary>
        Private m_sMNews() As Byte
        Private m_iMUID As Int32
        Private m_iIsSecrets As Short
        ''' <summary>
        ''' The field is Short, but the OnlineUserCount property exposes it as Int32 and is
        ''' converted on the way in.
        ''' </summary>
        Private m_iOnlineUserCount As Short
        Private m_sDescription As String

        Public Property Action() As String
            Get
                Return m_sAction
            End Get
            Set(ByVal Value As String)
                m_sAction = Value
            End Set
        End Property

        Public Property MID() As Int32
            Get
                Return m_iMID
            End Get
            Set(ByVal Value As Int32)
                m_iMID = Value
            End Set
        End Property

        Public Property MName() As String
            Get
                Return m_sMName
            End Get
            Set(ByVal Value As String)
                m_sMName = Value
            End Set
        End Property

        Public Property StartDate() As String
            Get
                Return m_dStartDate
            End Get
            Set(ByVal Value As String)
                m_dStartDate = Value
            End Set
        End Property

        Public Property EndDate() As String
            Get
                Return m_dEndDate
            End Get
            Set(ByVal Value As String)
                m_dEndDate = Value
            End Set
        End Property

        Public Property AllowAnyOne() As Short
            Get
                Return m_iAllowAnyOne
            End Get
            Set(ByVal Value As Short)
                m_iAllowAnyOne = Value
            End Set
        End Property

        Public Property IsEnable() As Short
            Get
                Return m_iIsEnable
            End Get
            Set(ByVal Value As Short)
                m_iIsEnable = Value
            End Set
        End Property

        Public Property MNews() As Byte()
            Get
                Return m_sMNews
            End Get
            Set(ByVal Value() As Byte)
                m_sMNews = Value
            End Set
        End Property

        Public Property MUID() As Int32
            Get
                Return m_iMUID
            End Get
            Set(ByVal Value As Int32)
                m_iMUID = Value
            End Set
        End Property

        Public Property IsSecrets() As Short
            Get
                Return m_iIsSecrets
            End Get
            Set(ByVal Value As Short)
                m_iIsSecrets = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter widens the stored Short back to Int32, so reads never lose data.
        ''' </summary>
        Public Property OnlineUserCount() As Int32
            Get
                Return m_iOnlineUserCount
            End Get
            Set(ByVal Value As Int32)
                ' CShort rejects values outside -32768 to 32767 with an OverflowException. For
                ' example, 300 is stored as 300, but 40000 throws before the field changes.
                m_iOnlineUserCount = CShort(Value)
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
#End Region

#Region "Public Method"
        '类方法：(保存) MRoomInfo.
        Public Function MRoomInfo(ByVal cnndata As SqlConnection) As DataTable
            Const ProcName As String = "MRoomInfo"
            cmmStar(cnndata, ProcName)

            With cmmData.Parameters
                .Add("@Action", SqlDbType.VarChar).Value = m_sAction
                .Add("@MID", SqlDbType.Int).Value = m_iMID
                .Add("@MName", SqlDbType.VarChar).Value = m_sMName
                .Add("@StartDate", SqlDbType.VarChar).Value = m_dStartDate
                .Add("@EndDate", SqlDbType.VarChar).Value = m_dEndDate
                ' AllowAnyOne, IsEnable and IsSecrets are Short but sent as TinyInt, so only 0 to
                ' 255 fits the server type.
                .Add("@AllowAnyOne", SqlDbType.TinyInt).Value = m_iAllowAnyOne
                .Add("@IsEnable", SqlDbType.TinyInt).Value = m_iIsEnable
                ' MNews is assigned as it is. Unlike Content in MailFormInfo, it is not converted
                ' to DBNull when it is Nothing.
                .Add("@MNews", SqlDbType.Image).Value = m_sMNews
                .Add("@MUID", SqlDbType.Int).Value = m_iMUID
                .Add("@IsSecrets", SqlDbType.TinyInt).Value = m_iIsSecrets
                ' The Short field is sent as Int, the type the property exposes.
                .Add("@OnlineUserCount", SqlDbType.Int).Value = m_iOnlineUserCount
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With

            ' The caller receives whatever cmmEnd leaves in MRoomInfo.
            cmmEnd(MRoomInfo, 1, 0, 999)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MRoomStyleInfo"
    '==================================================
    '类名：MRoomStyleInfo
    '作用：MRoomStyleInfo

    Public Class Cls_MRoomStyleInfo : Inherits ClsAcNew
#Region "Public Parameters"
        ''' <summary>
        ''' Each field maps to one parameter of the same name. Font settings are kept as separate
        ''' plain values, and colours are held as strings.
        ''' </summary>
        Private m_sAction As String
        Private m_iUIStyleID As Int32
        Private m_sUIStyleName As String
        ''' <summary>
        ''' MID is Int64 here and sent as BigInt, while MRoomInfo keeps its MID as Int32 and sends
        ''' it as Int.
        ''' </summary>
        Private m_iMID As Int64
        Private m_sFontName As String
        Private m_iFontSize As Short
        Private m_iItalic As Short
        Private m_iUderLine As Short
        Private m_sFontColor As String
        Private m_sSuffix As String
        Private m_sBackGroundColor As String

        Public Property Action() As String
            Get
                Return m_sAction
            End Get
            Set(ByVal Value As String)
                m_sAction = Value
            End Set
        End Property

        Public Property UIStyleID() As Int32
            Get
                Return m_iUIStyleID
            End Get
            Set(ByVal Value As Int32)
                m_iUIStyleID = Value
            End Set
        End Property

        Public Property UIStyleName() As String
            Get
                Return m_sUIStyleName
            End Get
            Set(ByVal Value As String)
                m_sUIStyleName = Value
            End Set
        End Property

        Public Property MID() As Int64
            Get
                Return m_iMID
            End Get
            Set(ByVal Value As Int64)
                m_iMID = Value
            End Set
        End Property

        Public Property FontName() As String
            Get
                Return m_sFontName
            End Get
            Set(ByVal Value As String)
                m_sFontName = Value
            End Set
        End Property

        Public Property FontSize() As Short
            Get
                Return m_iFontSize
            End Get
            Set(ByVal Value As Short)
                m_iFontSize = Value
            End Set
        End Property

        Public Property Italic() As Short
            Get
                Return m_iItalic
            End Get
            Set(ByVal Value As Short)
                m_iItalic = Value
            End Set
        End Property

        Public Property UderLine() As Short
            Get
                Return m_iUderLine
            End Get
            Set(ByVal Value As Short)
                m_iUderLine = Value
            End Set
        End Property

        Public Property FontColor() As String
            Get
                Return m_sFontColor
            End Get
            Set(ByVal Value As String)
                m_sFontColor = Value
            End Set
        End Property

        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property

        Public Property BackGroundColor() As String
            Get
                Return m_sBackGroundColor
            End Get
            Set(ByVal Value As String)
                m_sBackGroundColor = Value
            End Set
        End Property
#End Region

#Region "Public Method"
        '类方法：(保存) MRoomStyleInfo.
        Public Function MRoomStyleInfo(ByVal cnndata As SqlConnection) As DataTable
            Const ProcName As String = "MRoomStyleInfo"
            cmmStar(cnndata, ProcName)

            With cmmData.Parameters
                .Add("@Action", SqlDbType.VarChar).Value = m_sAction
                ' UIStyleID is Int32 and is sent as Int.
                .Add("@UIStyleID", SqlDbType.Int).Value = m_iUIStyleID
                .Add("@UIStyleName", SqlDbType.VarChar).Value = m_sUIStyleName
                .Add("@MID", SqlDbType.BigInt).Value = m_iMID
                .Add("@FontName", SqlDbType.VarChar).Value = m_sFontName
                .Add("@FontSize", SqlDbType.SmallInt).Value = m_iFontSize
                ' Italic and UderLine are Short but sent as TinyInt, so only 0 to 255 fits the
                ' server type.
                .Add("@Italic", SqlDbType.TinyInt).Value = m_iItalic
                ' The parameter name is spelled @UderLine and must stay spelled that way to match
                ' the procedure.
                .Add("@UderLine", SqlDbType.TinyInt).Value = m_iUderLine
                .Add("@FontColor", SqlDbType.VarChar).Value = m_sFontColor
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@BackGroundColor", SqlDbType.VarChar).Value = m_sBackGroundColor
            End With

            ' The result comes back through the MRoomStyleInfo return variable.
            cmmEnd(MRoomStyleInfo, 1, 0)
        End Function
#End Region
    End Class
#End Region

#Region "..Cls_MenuRight"
    '==================================================
    '类名：原：ST_MenuRight  (To)
    '作用：设置用户权限设置窗体
    Public Class Cls_MenuRight : Inherits ClsAcNec
#Region "Public Parameters"
        Private m_iRightCode As Int32
        Private m_iIsTreeView As Short
        Private m_sPara As String
        ''' <summary>
        ''' Ver starts as NETWEB, so MenuRight adds the ",###" suffix to the password unless a
        ''' caller sets Ver to an empty string.
        ''' </summary>
        Private m_sVer As String = "NETWEB"
        ''' <summary>
        ''' m_OldTable keeps the table from the last MenuRight call on this instance. It persists
        ''' until NewClear empties its rows or a later call replaces it.
        ''' </summary>
        Private m_OldTable As DataTable
        ''' <summary>
        ''' m_HideTable is reloaded from m_OldTable at the start of each MenuRight call. It is then
        ''' trimmed as its rows are matched against the new result.
        ''' </summary>
        Private m_HideTable As DataTable

        Public Property RightCode() As Int32
            Get
                Return m_iRightCode
            End Get
            Set(ByVal Value As Int32)
                m_iRightCode = Value
            End Set
        End Property

        ''' <summary>
        ''' IsTreeView is a Boolean view of the same Short field that IsTV exposes. Any nonzero
        ''' value reads as True; for example, IsTV = 2 makes IsTreeView True. Setting IsTreeView
        ''' stores only 1 or 0.
        ''' </summary>
        Public Property IsTreeView() As Boolean
            Get
                Return IIf(m_iIsTreeView = 0, False, True)
            End Get
            Set(ByVal Value As Boolean)
                m_iIsTreeView = IIf(Value = True, 1, 0)
            End Set
        End Property

        Public Property IsTV() As Short
            Get
                Return m_iIsTreeView
            End Get
            Set(ByVal Value As Short)
                m_iIsTreeView = Value
            End Set
        End Property

        Public Property Para() As String
            Get
                Return m_sPara
            End Get
            Set(ByVal Value As String)
                m_sPara = Value
            End Set
        End Property

        Public Property Ver() As String
            '来自哪个版本函数；用于区别输出不同的结果
            '这个可以保存，不同的前台有不同的值
            Get
                Return m_sVer
            End Get
            Set(ByVal Value As String)
                m_sVer = Value
            End Set
        End Property

        ''' <summary>
        ''' After MenuRight, this holds the rows of the previous table whose No value found no match
        ''' in the new result. If there was no previous table, it is Nothing.
        ''' </summary>
        Public ReadOnly Property HideTable() As DataTable
            '得到隐藏的表
            Get
                Return m_HideTable
            End Get
        End Property
#End Region
#Region "Public Method"
        Public Sub Resh()
        End Sub

        ''' <summary>
        ''' Runs the MenuRight procedure and returns a copy of the result. If a previous result
        ''' exists, rows from it that match by No and by the third column are removed from the copy.
        ''' For example, if the previous table has No 5 with third column A and No 7 with B, and the
        ''' new one has No 5 with A and No 7 with C, only row 5 is dropped.
        ''' </summary>
        Public Function MenuRight(ByVal cnndata As SqlConnection) As DataTable
            '注：+b,两个参数(m_sVer) ,这里用于对前台 ReShTreeMenu 不同的输出
            If m_sVer <> "" Then m_sPassword = Password & ",###" & m_sVer '加前后台版本标志
            ' The Ver suffix is added to m_sPassword just before this, and cmmStar is then called
            ' with the MenuRight procedure name.
            Const ProcName As String = "MenuRight"
            cmmStar(cnndata, ProcName)

            With cmmData.Parameters
                .Add("@RightCode", SqlDbType.Int).Value = m_iRightCode
                .Add("@IsTreeView", SqlDbType.SmallInt).Value = m_iIsTreeView
                .Add("@Para", SqlDbType.VarChar).Value = m_sPara
            End With
            ' The previous result becomes the hide list before cmmEnd runs. On the first call
            ' m_OldTable is Nothing, so nothing is filtered.
            m_HideTable = m_OldTable
            ' The new result is handed to cmmEnd through the m_OldTable field, not through the
            ' function's return variable, so it stays on the instance for the next call.
            cmmEnd(m_OldTable, 1, 0, 999)

            ' A copy is filtered and returned, so removals never touch m_OldTable itself.
            Dim TheTable As DataTable = m_OldTable.Copy
            If Not m_HideTable Is Nothing Then
                Dim BtRow As DataRow()
                ' ii is Int16, so the hide table must have at most 32768 rows, or this assignment
                ' overflows.
                Dim ii As Int16 = m_HideTable.Rows.Count - 1
                ' The loop walks from the last row to the first, so removing row ii does not shift
                ' the rows still to be visited.
                While ii >= 0
                    ' The first column of each hide row is matched against the No column of the
                    ' copy. Only the first match, BtRow(0), is examined below.
                    BtRow = TheTable.Select("No =" & m_HideTable.Rows(ii).Item(0))
                    If BtRow.Length > 0 Then
                        ' A row is removed from the copy only if its third column also equals the
                        ' hide row's third column. A match on No alone keeps the row.
                        If BtRow(0).Item(2) = m_HideTable.Rows(ii).Item(2) Then
                            TheTable.Rows.Remove(BtRow(0))
                        End If
                        ' Any hide row whose No was found is dropped from the hide list, whether
                        ' or not the third column matched. Only rows with no No match are left in
                        ' HideTable.
                        m_HideTable.Rows.Remove(m_HideTable.Rows(ii))
                    End If
                    ii -= 1
                End While
            End If
            ' The returned table is the filtered copy. m_OldTable keeps the full result for the
            ' next comparison.
            Return TheTable
        End Function

        Public Sub NewClear()
            '清空已加载的表（若又权限变化，比如新建房间）
            If Not m_OldTable Is Nothing Then
                ' Emptying the rows means the next MenuRight call starts with an empty hide list,
                ' so its result is returned without any rows removed. If no call has run yet,
                ' there is nothing to clear.
                m_OldTable.Rows.Clear()
            End If
        End Sub

#End Region
    End Class
#End Region

#Region "..Cls_MUserPhotoInfo"
    '==================================================
    '类名：MUserPhotoInfo
    '作用：MUserPhotoInfo

    Public Class Cls_MUserPhotoInfo : Inherits ClsAcNew
#Region "Public Parameters"
        ''' <summary>
        ''' Operation, UID and UserPhoto are sent on every call, whatever the operation is.
        ''' </summary>
        Private m_sOperation As String
        Private m_iUID As Int32
        ''' <summary>
        ''' The property stores the caller's byte array reference, not a copy.
        ''' </summary>
        Private m_bUserPhoto() As Byte

        Public Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
            End Set
        End Property

        Public Property UID() As Int32
            Get
                Return m_iUID
            End Get
            Set(ByVal Value As Int32)
                m_iUID = Value
            End Set
        End Property

        Public Property UserPhoto() As Byte()
            Get
                Return m_bUserPhoto
            End Get
            Set(ByVal Value() As Byte)
                m_bUserPhoto = Value
            End Set
        End Property


#End Region

#Region "Public Method"
        '类方法：(保存) MUserPhotoInfo.
        Public Function MUserPhotoInfo(ByVal cnndata As SqlConnection) As DataTable
            Const ProcName As String = "MUserPhotoInfo"
            cmmStar(cnndata, ProcName)

            cmmData.Parameters.Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
            cmmData.Parameters.Add("@UID", SqlDbType.Int).Value = m_iUID
            ' The photo bytes go out as an Image parameter. Unlike MailFormInfo, a Nothing array
            ' is not converted to DBNull here.
            cmmData.Parameters.Add("@UserPhoto", SqlDbType.Image).Value = m_bUserPhoto

            ' Callers receive whatever cmmEnd leaves in MUserPhotoInfo.
            cmmEnd(MUserPhotoInfo, 1, 0)
        End Function
#End Region
    End Class
#End Region

End Module
