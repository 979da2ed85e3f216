''' <summary>
''' Wraps calls to named SQL Server stored procedures, one class per procedure. The caller sets
''' properties, whose values sit in private fields, then calls the class's single method with a
''' SqlConnection. That method calls the inherited cmmStar with the connection and a procedure name,
''' adds one typed parameter per field to the inherited cmmdata command, and passes the function's
''' own return variable, an Integer or a DataTable, to the inherited cmmEnd. No method sets its
''' result any other way, except that UniqueID may replace it with an output parameter afterwards.
''' Several classes turn a marker value (-1, 0 or the text "null") into DBNull.Value, two build the
''' inherited m_sPassword string before cmmStar, and two read output parameters back after cmmEnd.
''' </summary>
Public Module ClTo_U
    ''' <summary>
    ''' Runs the UnDeleteCatalog procedure for one record ID and returns the DataTable that cmmEnd
    ''' leaves in the function's return variable.
    ''' </summary>
    Public Class Cls_UnDeleteCatalog
        Inherits ClToMod.ClsAcNew
        ''' <summary>
        ''' Declared Protected rather than Private, unlike the fields of the other classes in this
        ''' module, so a class derived from this one can read or set the ID directly without going
        ''' through the property.
        ''' </summary>
        Protected m_iID As Integer

        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property

        Public Function UnDeleteCatalog(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "UnDeleteCatalog")
            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID
            cmmEnd(UnDeleteCatalog)
        End Function
    End Class

    Public Class Cls_UniqueID
        Inherits ClToMod.ClsAcNex
        ''' <summary>
        ''' Sent as VarChar with no size, so the parameter's size follows the length of the name. A
        ''' name left as Nothing supplies no value, and the procedure then uses its parameter
        ''' default or rejects the call.
        ''' </summary>
        Private m_sTableName As String
        Public Property TableName() As String
            Get
                Return m_sTableName
            End Get
            Set(ByVal Value As String)
                m_sTableName = Value
            End Set
        End Property

        Public Function UniqueID(ByRef cnndata As SqlClient.SqlConnection) As Integer

            ''''用输出参数
            cmmStar(cnndata, "UniqueID")
            With cmmdata.Parameters
                .Add("@TableName", SqlDbType.VarChar).Value = m_sTableName
                ' Output only, so no value goes in. It has to be on the command before cmmEnd,
                ' because it is read back only after that call.
                .Add("@ID", SqlDbType.Int).Direction = ParameterDirection.Output
                cmmEnd(UniqueID)
                ' The output arrives as Object and becomes Integer through VB's implicit
                ' conversion on assignment to the function's return variable.
                If UniqueID <> 0 Then UniqueID = .Item("@ID").Value
            End With
        End Function
    End Class

    Public Class Cls_UniqueName
        Inherits ClToMod.ClsAcNex
        ''' <summary>
        ''' Long, sent as BigInt, which has exactly the range of Long, so no PID or CID value can
        ''' overflow its parameter.
        ''' </summary>
        Private m_iPID As Long  '父ID
        Private m_iCID As Long  '档号	
        Private m_sSubject As String
        Private m_sSuffix As String
        Public Property PID() As Long
            Get
                Return m_iPID
            End Get
            Set(ByVal Value As Long)
                m_iPID = Value
            End Set
        End Property

        Public Property CID() As Long
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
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

        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property

        ''' <summary>
        ''' Takes the connection ByVal, unlike the other methods here. Because SqlConnection is a
        ''' reference type, the same connection object reaches cmmStar either way.
        ''' </summary>
        Public Function UniqueName(ByVal cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UniqueName")
            With cmmdata.Parameters
                .Add("@PID", SqlDbType.BigInt).Value = m_iPID
                .Add("@CID", SqlDbType.BigInt).Value = m_iCID
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                ' InputOutput with a fixed size of 255. The current Subject goes in, and the value
                ' coming back is limited to 255 characters by the same size, so a longer input or
                ' output is cut to that length.
                .Add("@Subject", SqlDbType.VarChar, 255).Direction = ParameterDirection.InputOutput
                .Item("@Subject").Value = m_sSubject
            End With
            cmmEnd(UniqueName)
            ' Runs after cmmEnd, so the Subject property reports the procedure's output from here
            ' on. The Integer result of UniqueName is left exactly as cmmEnd set it.
            m_sSubject = cmmdata.Parameters.Item("@Subject").Value
        End Function
    End Class

    ''' <summary>
    ''' Passes two archive numbers, FromArchiveNO and ToArchiveNO, to UpdateArchiveNO and returns
    ''' the Integer that cmmEnd leaves.
    ''' </summary>
    Public Class Cls_UpdateArchiveNO
        Inherits ClToMod.ClsAcNec
        Private m_sFromArchiveNO As String
        Private m_sToArchiveNO As String

        Public Property FromArchiveNO() As String
            Get
                Return m_sFromArchiveNO
            End Get
            Set(ByVal Value As String)
                m_sFromArchiveNO = Value
            End Set
        End Property

        Public Property ToArchiveNO() As String
            Get
                Return m_sToArchiveNO
            End Get
            Set(ByVal Value As String)
                m_sToArchiveNO = Value
            End Set
        End Property

        ''' <summary>
        ''' Both numbers go out as VarChar, so they are sent as the exact text given. For example,
        ''' '007' arrives as '007', not as the number 7.
        ''' </summary>
        Public Function UpdateArchiveNO(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateArchiveNO")

            cmmdata.Parameters.Add("@FromArchiveNO", SqlDbType.VarChar).Value = m_sFromArchiveNO
            cmmdata.Parameters.Add("@ToArchiveNO", SqlDbType.VarChar).Value = m_sToArchiveNO

            cmmEnd(UpdateArchiveNO)
        End Function
    End Class

    ''' <summary>
    ''' Sends one author record, keyed by an Int ID, to UpdateAuthor with every other field as
    ''' VarChar text. A string field never set stays Nothing. SqlClient treats a parameter whose
    ''' Value is Nothing as not supplied, so the procedure uses that parameter's default or rejects
    ''' the call.
    ''' </summary>
    Public Class Cls_UpdateAuthor
        Inherits ClToMod.ClsAcNew
        Private m_iID As Integer  '流水号
        Private m_sAuthor As String  '立档单位
        Private m_sAddress As String   '地区地址
        Private m_sZip As String
        Private m_sTel As String
        Private m_sMailBox As String
        Private m_sEmail As String
        Private m_sRelation As String

        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property

        Public Property Author() As String
            Get
                Return m_sAuthor
            End Get
            Set(ByVal Value As String)
                m_sAuthor = Value
            End Set
        End Property
        Public Property Address() As String
            Get
                Return m_sAddress
            End Get
            Set(ByVal Value As String)
                m_sAddress = Value
            End Set
        End Property
        Public Property Zip() As String
            Get
                Return m_sZip
            End Get
            Set(ByVal Value As String)
                m_sZip = Value
            End Set
        End Property
        Public Property Tel() As String
            Get
                Return m_sTel
            End Get
            Set(ByVal Value As String)
                m_sTel = Value
            End Set
        End Property
        Public Property MailBox() As String
            Get
                Return m_sMailBox
            End Get
            Set(ByVal Value As String)
                m_sMailBox = Value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return m_sEmail
            End Get
            Set(ByVal Value As String)
                m_sEmail = Value
            End Set
        End Property
        Public Property Relation() As String
            Get
                Return m_sRelation
            End Get
            Set(ByVal Value As String)
                m_sRelation = Value
            End Set
        End Property

        Public Function UpdateAuthor(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateAuthor")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
                .Add("@Address", SqlDbType.VarChar).Value = m_sAddress
                .Add("@Zip", SqlDbType.VarChar).Value = m_sZip
                .Add("@Tel", SqlDbType.VarChar).Value = m_sTel
                .Add("@MailBox", SqlDbType.VarChar).Value = m_sMailBox
                .Add("@Email", SqlDbType.VarChar).Value = m_sEmail
                .Add("@Relation", SqlDbType.VarChar).Value = m_sRelation
            End With
            cmmEnd(UpdateAuthor)
        End Function
    End Class



    ''' <summary>
    ''' Sends a record ID and a BGQX value to UpdateBGQX. Here BGQX is text sent as VarChar, while
    ''' Cls_UpdateCatalog holds a field of the same name as a Short sent as SmallInt.
    ''' </summary>
    Public Class Cls_UpdateBGQX
        Inherits ClToMod.ClsAcNew
        Private m_iID As Integer '流水号
        Private m_sBGQX As String

        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        Public Property BGQX() As String
            Get
                Return m_sBGQX
            End Get
            Set(ByVal Value As String)
                m_sBGQX = Value
            End Set
        End Property
        Public Function UpdateBGQX(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateBGQX")

            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID
            cmmdata.Parameters.Add("@BGQX", SqlDbType.VarChar).Value = m_sBGQX
            cmmEnd(UpdateBGQX)
        End Function
    End Class

    ''' <summary>
    ''' Holds the descriptive fields of one catalog entry and sends them to the procedure named
    ''' updatecatalog, returning a DataTable. None of the parameters it adds is an ID, so the row
    ''' being changed is not chosen by anything this class sends.
    ''' </summary>
    Public Class Cls_UpdateCatalog
        Inherits ClToMod.ClsAcNec
        Private m_sSubject As String    '题名
        Private m_sTag As String    '标签
        ''' <summary>
        ''' Holds text despite the d prefix. FileDate is a String property sent as VarChar, so this
        ''' class parses no dates and sends the text exactly as given.
        ''' </summary>
        Private m_dFileDate As String   '日期
        Private m_sAuthor As String '责任者
        ''' <summary>
        ''' The Short fields of this class (MjID, Quantity, Pages, BGQX, State) all go out as
        ''' SmallInt, which has the same range as Short, so none can overflow its parameter.
        ''' </summary>
        Private m_iMjID As Short    '密级
        Private m_sEmergency As String  '紧急程度
        Private m_iQuantity As Short    '份数
        ''' <summary>
        ''' Zero marks a missing page count. UpdateCatalog sends DBNull for 0, so a real count of 0
        ''' cannot be stored through this class.
        ''' </summary>
        Private m_iPages As Short      '页数
        Private m_sGeogID As String '区域
        Private m_sQZH As String    '全宗号
        Private m_sZTC As String    '专题
        Private m_sFLH As String    '分类号
        Private m_sDescription As String    '说明
        Private m_iBGQX As Short    '保管期限
        Private m_sRela As String
        Private m_iState As Short
        Public Property Subject() As String
            Get
                Return m_sSubject
            End Get
            Set(ByVal Value As String)
                m_sSubject = Value
            End Set
        End Property

        Public Property Tag() As String
            Get
                Return m_sTag
            End Get
            Set(ByVal Value As String)
                m_sTag = Value
            End Set
        End Property

        Public Property FileDate() As String
            Get
                Return m_dFileDate
            End Get
            Set(ByVal Value As String)
                m_dFileDate = Value
            End Set
        End Property

        Public Property Author() As String
            Get
                Return m_sAuthor
            End Get
            Set(ByVal Value As String)
                m_sAuthor = Value
            End Set
        End Property

        Public Property MjID() As Short
            Get
                Return m_iMjID
            End Get
            Set(ByVal Value As Short)
                m_iMjID = Value
            End Set
        End Property

        Public Property Emergency() As String
            Get
                Return m_sEmergency
            End Get
            Set(ByVal Value As String)
                m_sEmergency = Value
            End Set
        End Property

        Public Property Quantity() As Short
            Get
                Return m_iQuantity
            End Get
            Set(ByVal Value As Short)
                m_iQuantity = Value
            End Set
        End Property

        Public Property Pages() As Short
            Get
                Return m_iPages
            End Get
            Set(ByVal Value As Short)
                m_iPages = Value
            End Set
        End Property

        Public Property GeogID() As String
            Get
                Return m_sGeogID
            End Get
            Set(ByVal Value As String)
                m_sGeogID = Value
            End Set
        End Property

        Public Property QZH() As String
            Get
                Return m_sQZH
            End Get
            Set(ByVal Value As String)
                m_sQZH = Value
            End Set
        End Property

        Public Property ZTC() As String
            Get
                Return m_sZTC
            End Get
            Set(ByVal Value As String)
                m_sZTC = Value
            End Set
        End Property

        Public Property FLH() As String
            Get
                Return m_sFLH
            End Get
            Set(ByVal Value As String)
                m_sFLH = Value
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

        Public Property BGQX() As Short
            Get
                Return m_iBGQX
            End Get
            Set(ByVal Value As Short)
                m_iBGQX = Value
            End Set
        End Property
        Public Property Rela() As String
            Get
                Return m_sRela
            End Get
            Set(ByVal Value As String)
                m_sRela = Value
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

        ''' <summary>
        ''' Parameters are added by name, in an order different from the field order. Each name has
        ''' to match the procedure's parameter name, so renaming a property does not require
        ''' renaming its parameter, and the reverse also holds.
        ''' </summary>
        Public Function UpdateCatalog(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "updatecatalog")
            With cmmdata.Parameters
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
                .Add("@MjID", SqlDbType.SmallInt).Value = m_iMjID
                .Add("@Emergency", SqlDbType.VarChar).Value = m_sEmergency
                .Add("@Quantity", SqlDbType.SmallInt).Value = m_iQuantity
                .Add("@BGQX", SqlDbType.SmallInt).Value = m_iBGQX
                .Add("@Rela", SqlDbType.VarChar).Value = m_sRela
                .Add("@State", SqlDbType.SmallInt).Value = m_iState
                ' IIf evaluates both branches and returns Object. With m_iPages at 0 the parameter
                ' gets DBNull.Value, so the procedure sees SQL NULL. With m_iPages at 12 it gets
                ' 12.
                .Add("@Pages", SqlDbType.SmallInt).Value = IIf((m_iPages = 0), DBNull.Value, m_iPages)
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Tag", SqlDbType.VarChar).Value = m_sTag
                .Add("@FileDate", SqlDbType.VarChar).Value = m_dFileDate
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
                .Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
                .Add("@ZTC", SqlDbType.VarChar).Value = m_sZTC
                .Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' Passes three more values, 8, 15 and 999, to cmmEnd after the result, where most
            ' methods here pass only the result. They belong to this call and must stay as
            ' written.
            cmmEnd(UpdateCatalog, (8), (15), 999)
        End Function
    End Class

    ''' <summary>
    ''' Sends FromID and ToID, both as Int, to the UpdateDB_Sequence procedure. Its method is called
    ''' CopyCatalog, but the procedure it runs is UpdateDB_Sequence. Cls_UpdateSVR_Sequence has a
    ''' method of the same name and shape that runs a different procedure.
    ''' </summary>
    Public Class Cls_UpdateDB_Sequence
        Inherits ClToMod.ClsAcNew
        Private m_iFromID As Integer
        Private m_iToID As Integer

        Public Property FromID() As Integer
            Get
                Return m_iFromID
            End Get
            Set(ByVal Value As Integer)
                m_iFromID = Value
            End Set
        End Property

        Public Property ToID() As Integer
            Get
                Return m_iToID
            End Get
            Set(ByVal Value As Integer)
                m_iToID = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the Integer that cmmEnd leaves. The method's name has no bearing on which
        ''' procedure runs. Only the string given to cmmStar decides that.
        ''' </summary>
        Public Function CopyCatalog(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateDB_Sequence")
            cmmdata.Parameters.Add("@FromID", SqlDbType.Int).Value = m_iFromID
            cmmdata.Parameters.Add("@ToID", SqlDbType.Int).Value = m_iToID
            cmmEnd(CopyCatalog)
        End Function
    End Class

    ''' <summary>
    ''' Sends the details of one file entry (sequence, subject, suffix, size and date) to
    ''' UpdateFile_Ext, with an optional UpdateField that may go out as NULL.
    ''' </summary>
    Public Class Cls_UpdateFile_Ext
        Inherits ClToMod.ClsAcNec
        Private m_iSequence As Short
        ''' <summary>
        ''' Subject and Suffix start as empty strings rather than Nothing, so if the caller never
        ''' sets them they still supply a value instead of being left unsupplied.
        ''' </summary>
        Private m_sSubject As String = ""
        Private m_sSuffix As String = ""
        Private m_iSize As Integer
        ''' <summary>
        ''' A Date left unset holds the type's default, the first day of year 1. That lies below the
        ''' smallest value SqlDbType.DateTime accepts, so FileDate has to be set before
        ''' UpdateFile_Ext runs.
        ''' </summary>
        Private m_dFileDate As Date
        Private m_sUpdateField As String
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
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
        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property
        Public Property Size() As Integer
            Get
                Return m_iSize
            End Get
            Set(ByVal Value As Integer)
                m_iSize = Value
            End Set
        End Property
        Public Property FileDate() As Date
            Get
                Return m_dFileDate
            End Get
            Set(ByVal Value As Date)
                m_dFileDate = Value
            End Set
        End Property
        Public Property UpdateField() As String
            Get
                Return m_sUpdateField
            End Get
            Set(ByVal Value As String)
                m_sUpdateField = Value
            End Set
        End Property

        ''' <summary>
        ''' Only UpdateField is mapped to NULL here. The numeric and date fields go out as values
        ''' even when left at their defaults.
        ''' </summary>
        Public Function UpdateFile_Ext(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateFile_Ext")
            With cmmdata.Parameters
                ' Sequence is a Short but goes out as TinyInt, which holds only 0 to 255. A
                ' Sequence of 300 or of -1 cannot be carried by this parameter.
                .Add("@Sequence", SqlDbType.TinyInt).Value = m_iSequence
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                ' Size is an Integer sent as VarChar, so the procedure receives its decimal text.
                ' For example, 2048 arrives as '2048'.
                .Add("@Size", SqlDbType.VarChar).Value = m_iSize
                .Add("@FileDate", SqlDbType.DateTime).Value = m_dFileDate
                ' Nothing in UpdateField becomes DBNull.Value, so the procedure sees SQL NULL. Any
                ' string that has been set is sent as given.
                .Add("@UpdateField", SqlDbType.VarChar).Value = IIf(m_sUpdateField Is Nothing, DBNull.Value, m_sUpdateField)
            End With
            cmmEnd(UpdateFile_Ext)
        End Function
    End Class

    ''' <summary>
    ''' Sends an ID, a suffix, a batch number, a Temp text value and a block of bytes to
    ''' UpdateFileTempContent.
    ''' </summary>
    Public Class Cls_UpdateFileTempContent
        Inherits ClToMod.ClsAcNew
        Private m_iID As Long
        Private m_sSuffix As String
        Private m_iBatch As Short
        Private m_sTemp As String
        Private m_mblock() As Byte
        Public Property ID() As Long
            Get
                Return m_iID
            End Get
            Set(ByVal Value As Long)
                m_iID = Value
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
        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property
        Public Property Temp() As String
            Get
                Return m_sTemp
            End Get
            Set(ByVal Value As String)
                m_sTemp = Value
            End Set
        End Property
        Public Property block() As Byte()
            Get
                Return m_mblock
            End Get
            Set(ByVal Value() As Byte)
                m_mblock = Value
            End Set
        End Property
        ''' <summary>
        ''' ID goes out as BigInt, matching Long, and Batch as SmallInt, matching Short, so neither
        ''' numeric value can overflow its parameter.
        ''' </summary>
        Public Function UpdateFileTempContent(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateFileTempContent")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.BigInt).Value = m_iID
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Temp", SqlDbType.VarChar).Value = m_sTemp
                ' The byte array goes out as Image, SQL Server's large binary type, and is passed
                ' whole. With no size given, the parameter's size follows the array's length.
                .Add("@block", SqlDbType.Image).Value = m_mblock
            End With
            cmmEnd(UpdateFileTempContent)
        End Function
    End Class

    ''' <summary>
    ''' Sends a user ID and a Short level value, Pw, to UpdateFindMj.
    ''' </summary>
    Public Class Cls_UpdateFindMj
        Inherits ClToMod.ClsAcNew
        Private m_iUid As Integer  '用户ID
        Private m_iPw As Short    '密级

        Public Property Uid() As Integer
            Get
                Return m_iUid
            End Get
            Set(ByVal Value As Integer)
                m_iUid = Value
            End Set
        End Property

        Public Property Pw() As Short
            Get
                Return m_iPw
            End Get
            Set(ByVal Value As Short)
                m_iPw = Value
            End Set
        End Property

        ''' <summary>
        ''' Uid goes out as Int and Pw as SmallInt. Both match the field types exactly, so any value
        ''' the properties accept fits.
        ''' </summary>
        Public Function UpdateFindMj(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateFindMj")
            cmmdata.Parameters.Add("@Uid", SqlDbType.Int).Value = m_iUid
            cmmdata.Parameters.Add("@Pw", SqlDbType.SmallInt).Value = m_iPw
            cmmEnd(UpdateFindMj)
        End Function
    End Class

    ''' <summary>
    ''' Sends FLH with its FLName and Description, all as VarChar, to UpdateFLH.
    ''' </summary>
    Public Class Cls_UpdateFLH
        Inherits ClToMod.ClsAcNew
        Private m_sFLH As String    '分类号
        Private m_sFLName As String    '分类名称
        Private m_sDescription As String    '说明
        Public Property FLH() As String
            Get
                Return m_sFLH
            End Get
            Set(ByVal Value As String)
                m_sFLH = Value
            End Set
        End Property

        Public Property FLName() As String
            Get
                Return m_sFLName
            End Get
            Set(ByVal Value As String)
                m_sFLName = Value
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

        ''' <summary>
        ''' No value is checked or converted here. A property left as Nothing leaves its parameter
        ''' unsupplied, and the procedure's default or error decides the outcome.
        ''' </summary>
        Public Function UpdateFLH(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateFLH")
            With cmmdata.Parameters
                .Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
                .Add("@FLName", SqlDbType.VarChar).Value = m_sFLName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription

            End With
            cmmEnd(UpdateFLH)
        End Function
    End Class

    ''' <summary>
    ''' Sends Geog, Zone and Description as text to UpdateGeog.
    ''' </summary>
    Public Class Cls_UpdateGeog
        Inherits ClToMod.ClsAcNew
        Private m_sGeog As String  '区域号
        Private m_sZone As String    '分区
        Private m_sDescription As String  '说明
        Public Property Geog() As String
            Get
                Return m_sGeog
            End Get
            Set(ByVal Value As String)
                m_sGeog = Value
            End Set
        End Property

        Public Property Zone() As String
            Get
                Return m_sZone
            End Get
            Set(ByVal Value As String)
                m_sZone = Value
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

        Public Function UpdateGeog(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateGeog")
            With cmmdata.Parameters
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeog
                .Add("@Zone", SqlDbType.VarChar).Value = m_sZone
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdateGeog)
        End Function
    End Class

    ''' <summary>
    ''' Sends two Short limits, MaxQuantity and MinQuantity, to updateGoodsMaxMin as SmallInt.
    ''' </summary>
    Public Class Cls_UpdateGoodsMaxMin
        Inherits ClToMod.ClsAcNec
        Private m_iMaxQuantity As Short    '份数
        Private m_iMinQuantity As Short    '份数
        Public Property MaxQuantity() As Short
            Get
                Return m_iMaxQuantity
            End Get
            Set(ByVal Value As Short)
                m_iMaxQuantity = Value
            End Set
        End Property
        Public Property MinQuantity() As Short
            Get
                Return m_iMinQuantity
            End Get
            Set(ByVal Value As Short)
                m_iMinQuantity = Value
            End Set
        End Property
        ''' <summary>
        ''' The class does not check that MinQuantity is at most MaxQuantity. Both are sent as set,
        ''' so that ordering is left to the caller or the procedure.
        ''' </summary>
        Public Function UpdateGoodsMaxMin(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "updateGoodsMaxMin")
            With cmmdata.Parameters
                .Add("@MaxQuantity", SqlDbType.SmallInt).Value = m_iMaxQuantity
                .Add("@MinQuantity", SqlDbType.SmallInt).Value = m_iMinQuantity
            End With
            cmmEnd(UpdateGoodsMaxMin)
        End Function
    End Class

    ''' <summary>
    ''' Sends one mail record, keyed by MailID, to UpdateMailTo and returns a DataTable. Two numeric
    ''' fields use -1 to mean "send NULL".
    ''' </summary>
    Public Class Cls_UpdateMailTo
        Inherits ClToMod.ClsAcNew
        Private m_iMailID As Long '编号
        Private m_sMode As String '方式号
        Private m_iMailType As Short  '邮寄类型
        Private m_sProcess As String  '过程记录
        Private m_sAddress As String  '地区地址
        Private m_sReceiver As String '收件人
        Private m_sZip As String
        Private m_sTel As String
        Private m_sOfficer As String  '责任人
        Private m_iIsAnswer As Short  '[是否需要回复]
        Private m_iDays As Short
        Private m_sDescription As String  '[说明]
        ''' <summary>
        ''' UID and SMS start at -1, which UpdateMailTo turns into SQL NULL. A caller that needs -1
        ''' itself as a value cannot send it through this class.
        ''' </summary>
        Private m_iUID As Integer = -1
        Private m_iSMS As Short = -1
        Private m_sMphone As String
        Private m_sProcessDesc As String
        Public Property MailID() As Long
            Get
                Return m_iMailID
            End Get
            Set(ByVal Value As Long)
                m_iMailID = Value
            End Set
        End Property

        Public Property Mode() As String
            Get
                Return m_sMode
            End Get
            Set(ByVal Value As String)
                m_sMode = Value
            End Set
        End Property

        Public Property MailType() As Short
            Get
                Return m_iMailType
            End Get
            Set(ByVal Value As Short)
                m_iMailType = Value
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
        Public Property Address() As String
            Get
                Return m_sAddress
            End Get
            Set(ByVal Value As String)
                m_sAddress = Value
            End Set
        End Property
        Public Property Receiver() As String
            Get
                Return m_sReceiver
            End Get
            Set(ByVal Value As String)
                m_sReceiver = Value
            End Set
        End Property

        Public Property Zip() As String
            Get
                Return m_sZip
            End Get
            Set(ByVal Value As String)
                m_sZip = Value
            End Set
        End Property

        Public Property Tel() As String
            Get
                Return m_sTel
            End Get
            Set(ByVal Value As String)
                m_sTel = Value
            End Set
        End Property

        Public Property Officer() As String
            Get
                Return m_sOfficer
            End Get
            Set(ByVal Value As String)
                m_sOfficer = Value
            End Set
        End Property

        Public Property IsAnswer() As Short
            Get
                Return m_iIsAnswer
            End Get
            Set(ByVal Value As Short)
                m_iIsAnswer = Value
            End Set
        End Property

        Public Property Days() As Short
            Get
                Return m_iDays
            End Get
            Set(ByVal Value As Short)
                m_iDays = Value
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
        Public Property UID() As Integer
            Get
                Return m_iUID
            End Get
            Set(ByVal Value As Integer)
                m_iUID = Value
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
        Public Property ProcessDesc() As String
            Get
                Return m_sProcessDesc
            End Get
            Set(ByVal Value As String)
                m_sProcessDesc = Value
            End Set
        End Property

        ''' <summary>
        ''' MailID goes out as BigInt to match Long, and Days as SmallInt to match Short. The text
        ''' fields are sized by their own length.
        ''' </summary>
        Public Function UpdateMailTo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "UpdateMailTo")
            With cmmdata.Parameters
                .Add("@MailID", SqlDbType.BigInt).Value = m_iMailID
                .Add("@Mode", SqlDbType.VarChar).Value = m_sMode
                ' MailType and IsAnswer are Shorts sent as TinyInt, so only 0 to 255 fit.
                ' Cls_UpdateProcessMMailto sends its fields of the same names as SmallInt instead.
                .Add("@MailType", SqlDbType.TinyInt).Value = m_iMailType
                .Add("@Process", SqlDbType.VarChar).Value = m_sProcess
                .Add("@Address", SqlDbType.VarChar).Value = m_sAddress
                .Add("@Receiver", SqlDbType.VarChar).Value = m_sReceiver
                .Add("@Zip", SqlDbType.VarChar).Value = m_sZip
                .Add("@Tel", SqlDbType.VarChar).Value = m_sTel
                .Add("@Officer", SqlDbType.VarChar).Value = m_sOfficer
                .Add("@IsAnswer", SqlDbType.TinyInt).Value = m_iIsAnswer
                .Add("@Days", SqlDbType.SmallInt).Value = m_iDays
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                ' Example: with UID left at -1 the procedure receives NULL for @UID, and after UID
                ' = 15 it receives 15. SMS on the next line follows the same rule.
                .Add("@UID", SqlDbType.Int).Value = IIf(m_iUID = -1, DBNull.Value, m_iUID)
                .Add("@SMS", SqlDbType.SmallInt).Value = IIf(m_iSMS = -1, DBNull.Value, m_iSMS)
                .Add("@Mphone", SqlDbType.VarChar).Value = m_sMphone
                .Add("@ProcessDesc", SqlDbType.VarChar).Value = m_sProcessDesc
            End With
            cmmEnd(UpdateMailTo)
        End Function
    End Class

    ''' <summary>
    ''' Sends Batch, Sequence, a MailToTime string and an optional MailID to updatemailtotime.
    ''' </summary>
    Public Class Cls_UpdateMailToTime
        Inherits ClToMod.ClsAcNec
        Private m_iBatch As Short
        Private m_iSequence As Short
        ''' <summary>
        ''' Text despite the d prefix. It is sent as VarChar exactly as set, so this class applies
        ''' no date format.
        ''' </summary>
        Private m_dMailToTime As String
        ''' <summary>
        ''' Starts at -1, which UpdateMailtoTime sends as NULL. Cls_UpdateProcessState and
        ''' Cls_UpdateTaken use the same -1 marker for their MailID.
        ''' </summary>
        Private m_iMailID As Long = -1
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
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Public Property MailToTime() As String
            Get
                Return m_dMailToTime
            End Get
            Set(ByVal Value As String)
                m_dMailToTime = Value
            End Set
        End Property
        Public Property MailID() As Long
            Get
                Return m_iMailID
            End Get
            Set(ByVal Value As Long)
                m_iMailID = Value
            End Set
        End Property
        ''' <summary>
        ''' Example: Batch 2, Sequence 5 and MailID left at -1 send 2, 5 and NULL. With MailID 880
        ''' the last parameter becomes 880.
        ''' </summary>
        Public Function UpdateMailtoTime(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "updatemailtotime")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@MailToTime", SqlDbType.VarChar).Value = m_dMailToTime
                .Add("@MailID", SqlDbType.BigInt).Value = IIf(m_iMailID = -1, DBNull.Value, m_iMailID)
            End With
            cmmEnd(UpdateMailtoTime)
        End Function
    End Class

    ''' <summary>
    ''' Sends MjID with Name and Description to UpdateMj.
    ''' </summary>
    Public Class Cls_UpdateMj
        Inherits ClToMod.ClsAcNew
        Private m_iMjID As Integer
        Private m_sName As String
        Private m_sDescription As String  '说明
        Public Property MjID() As Integer
            Get
                Return m_iMjID
            End Get
            Set(ByVal Value As Integer)
                m_iMjID = Value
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

        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property

        ''' <summary>
        ''' MjID is an Integer here and goes out as Int, while Cls_UpdateCatalog keeps its MjID as a
        ''' Short sent as SmallInt.
        ''' </summary>
        Public Function UpdateMj(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateMj")
            With cmmdata.Parameters
                .Add("@MjID", SqlDbType.Int).Value = m_iMjID
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdateMj)
        End Function
    End Class

    ''' <summary>
    ''' Sends a Mode number to UpdateMode. Its four text properties are not parameters; they are
    ''' packed into the inherited m_sPassword before the command is started.
    ''' </summary>
    Public Class Cls_UpdateMode
        Inherits ClToMod.ClsAcNec
        Private m_iMode As Short
        Private m_sSuff_GD As String
        Private m_sWs_JH As String
        Private m_sLJFS_JH As String
        Private m_sBHFS_JH As String
        Public Property Mode() As Short
            Get
                Return m_iMode
            End Get
            Set(ByVal Value As Short)
                m_iMode = Value
            End Set
        End Property
        Public Property Suff_GD() As String
            Get
                Return m_sSuff_GD
            End Get
            Set(ByVal Value As String)
                m_sSuff_GD = Value
            End Set
        End Property
        Public Property Ws_JH() As String
            Get
                Return m_sWs_JH
            End Get
            Set(ByVal Value As String)
                m_sWs_JH = Value
            End Set
        End Property
        Public Property LJFS_JH() As String
            Get
                Return m_sLJFS_JH
            End Get
            Set(ByVal Value As String)
                m_sLJFS_JH = Value
            End Set
        End Property
        Public Property BHFS_JH() As String
            Get
                Return m_sBHFS_JH
            End Get
            Set(ByVal Value As String)
                m_sBHFS_JH = Value
            End Set
        End Property

        ''' <summary>
        ''' Only Mode becomes a command parameter. m_sPassword is built first and cmmStar runs after
        ''' it, and that order has to be kept so the string is in place before cmmStar is called.
        ''' </summary>
        Public Function UpdateMode(ByRef cnndata As SqlClient.SqlConnection) As Integer
            ' Example: with Password 'pw' and the four values 'a', 'b', 'c' and 'd', m_sPassword
            ' becomes 'pw,###a,b,c,d'. A property left as Nothing adds no text but keeps its
            ' comma, so the four values stay in fixed positions. A comma inside any value would
            ' shift the positions of the ones after it.
            m_sPassword = Password & ",###" & m_sSuff_GD & "," & m_sWs_JH & "," & m_sLJFS_JH & "," & m_sBHFS_JH
            cmmStar(cnndata, "UpdateMode")
            cmmdata.Parameters.Add("@Mode", SqlDbType.SmallInt).Value = m_iMode
            cmmEnd(UpdateMode)
        End Function
    End Class

    ''' <summary>
    ''' Sends a field definition to UpdateOtherField: a name, an OfType text, SubItems and a Value.
    ''' It also sends two sequence numbers, either of which may go out as NULL.
    ''' </summary>
    Public Class Cls_UpdateOtherField
        Inherits ClToMod.ClsAcNec
        ''' <summary>
        ''' -1 marks "no sequence". Both Sequence and OldSequence start there and go out as NULL
        ''' until they are set.
        ''' </summary>
        Private m_iSequence As Short = -1
        Private m_iOldSequence As Short = -1
        Private m_sName As String
        Private m_sOfType As String
        Private m_sSubItems As String
        Private m_sValue As String

        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property

        Public Property OldSequence() As Short
            Get
                Return m_iOldSequence
            End Get
            Set(ByVal value As Short)
                m_iOldSequence = value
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

        Public Property OfType() As String
            Get
                Return m_sOfType
            End Get
            Set(ByVal Value As String)
                m_sOfType = Value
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
        ''' <summary>
        ''' The setter's parameter is also named Value. Inside the setter that name means the
        ''' parameter, so the assignment stores the new text instead of reading the property.
        ''' </summary>
        Public Property Value() As String
            Get
                Return m_sValue
            End Get
            Set(ByVal Value As String)
                m_sValue = Value
            End Set
        End Property
        Public Function UpdateOtherField(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateOtherField")
            With cmmdata.Parameters
                ' Example: Sequence 4 with OldSequence left at -1 sends @Sequence 4 and
                ' @OldSequence NULL. Setting the two to 4 and 2 sends 4 and 2.
                .Add("@Sequence", SqlDbType.SmallInt).Value = IIf(m_iSequence = -1, DBNull.Value, m_iSequence)
                .Add("@OldSequence", SqlDbType.SmallInt).Value = IIf(m_iOldSequence = -1, DBNull.Value, m_iOldSequence)
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@OfType", SqlDbType.VarChar).Value = m_sOfType
                .Add("@SubItems", SqlDbType.VarChar).Value = m_sSubItems
                .Add("@Value", SqlDbType.VarChar).Value = m_sValue
            End With
            cmmEnd(UpdateOtherField)
        End Function
    End Class

    ''' <summary>
    ''' Sends a source database name, a server name and a Long FromCID to UpdateOtherFieldRefers.
    ''' FromCID goes out as BigInt, which matches the range of Long.
    ''' </summary>
    Public Class Cls_UpdateOtherFieldRefers
        Inherits ClToMod.ClsAcNec
        Private m_sFromDatabaseName As String   ' 指针 源
        Private m_sFromServerName As String
        Private m_iFromCID As Long
        Public Property FromDatabaseName() As String
            Get
                Return m_sFromDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sFromDatabaseName = Value
            End Set
        End Property
        Public Property FromServerName() As String
            Get
                Return m_sFromServerName
            End Get
            Set(ByVal Value As String)
                m_sFromServerName = Value
            End Set
        End Property
        Public Property FromCID() As Long
            Get
                Return m_iFromCID
            End Get
            Set(ByVal Value As Long)
                m_iFromCID = Value
            End Set
        End Property
        Public Function UpdateOtherFieldRefers(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateOtherFieldRefers")
            With cmmdata.Parameters
                .Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
                .Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
                .Add("@FromCID", SqlDbType.BigInt).Value = m_iFromCID
            End With
            cmmEnd(UpdateOtherFieldRefers)
        End Function
    End Class

    ''' <summary>
    ''' Sends one Sequence and its text Value to UpdateOtherFieldValue. Unlike Cls_UpdateOtherField,
    ''' this class has no -1 marker: Sequence starts at 0, and any value, -1 included, is sent as a
    ''' number.
    ''' </summary>
    Public Class Cls_UpdateOtherFieldValue
        Inherits ClToMod.ClsAcNec
        Private m_iSequence As Short
        Private m_sValue As String
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        ''' <summary>
        ''' As in Cls_UpdateOtherField, the setter parameter named Value hides the property inside
        ''' the setter, so the field receives the incoming text.
        ''' </summary>
        Public Property Value() As String
            Get
                Return m_sValue
            End Get
            Set(ByVal Value As String)
                m_sValue = Value
            End Set
        End Property
        Public Function UpdateOtherFieldValue(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateOtherFieldValue")
            cmmdata.Parameters.Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
            cmmdata.Parameters.Add("@Value", SqlDbType.VarChar).Value = m_sValue
            cmmEnd(UpdateOtherFieldValue)
        End Function
    End Class

    ''' <summary>
    ''' Sends a Sequence with its State and Description text to UpdatePaperState.
    ''' </summary>
    Public Class Cls_UpdatePaperState
        Inherits ClToMod.ClsAcNec
        Private m_iSequence As Short
        Private m_sState As String
        Private m_sDescription As String

        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Public Property State() As String
            Get
                Return m_sState
            End Get
            Set(ByVal Value As String)
                m_sState = Value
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
        ''' <summary>
        ''' There are no marker values here. A Sequence of 0 or -1 is sent as that number, and text
        ''' left as Nothing leaves its parameter unsupplied.
        ''' </summary>
        Public Function UpdatePaperState(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdatePaperState")
            With cmmdata.Parameters
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@State", SqlDbType.VarChar).Value = m_sState
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdatePaperState)
        End Function
    End Class

    Public Class Cls_UpdatePassword
        Inherits ClToMod.ClsAcNew
        Private m_sNewPassword As String '新密码
        Public Property NewPassword() As String
            Get
                Return m_sNewPassword
            End Get
            Set(ByVal Value As String)
                m_sNewPassword = Value
            End Set
        End Property

        ''' <summary>
        ''' The procedure and parameter names differ from the property name. Each has to match the
        ''' database exactly as written, whatever the property is called.
        ''' </summary>
        Public Function UpdatePassword(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdatePslwd")
            cmmdata.Parameters.Add("@NewPslwd", SqlDbType.VarChar).Value = m_sNewPassword
            cmmEnd(UpdatePassword)
        End Function
    End Class

    ''' <summary>
    ''' Sends a PMID and a PMUID, both as Int, to UpdatePMUID and returns a DataTable.
    ''' </summary>
    Public Class Cls_UpdatePMUID
        Inherits ClToMod.ClsAcNew
        Private m_iPMID As Integer
        Private m_iPMUID As Integer
        Public Property PMID() As Integer
            Get
                Return m_iPMID
            End Get
            Set(ByVal Value As Integer)
                m_iPMID = Value
            End Set
        End Property
        Public Property PMUID() As Integer
            Get
                Return m_iPMUID
            End Get
            Set(ByVal Value As Integer)
                m_iPMUID = Value
            End Set
        End Property
        Public Function UpdatePMUID(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "UpdatePMUID")
            cmmdata.Parameters.Add("@PMID", SqlDbType.Int).Value = m_iPMID
            cmmdata.Parameters.Add("@PMUID", SqlDbType.Int).Value = m_iPMUID
            cmmEnd(UpdatePMUID)
        End Function
    End Class

    ''' <summary>
    ''' Sends one row of mail settings tied to a PMID and a Sequence to UpdateProcessMMailto and
    ''' returns a DataTable. Unlike Cls_UpdateMailTo, no field here has a -1 marker: UID and SMS
    ''' start at 0 and always go out as numbers, never as NULL.
    ''' </summary>
    Public Class Cls_UpdateProcessMMailto
        Inherits ClToMod.ClsAcNew
        Private m_iPMMID As Integer
        Private m_iPMID As Integer
        Private m_iSequence As Short
        Private m_sMode As String
        Private m_iMailType As Short
        Private m_sProcess As String
        Private m_sProcessDesc As String
        Private m_sReceiver As String
        Private m_iUID As Integer
        Private m_iIsAnswer As Short
        Private m_iDays As Short
        Private m_iSMS As Short
        Private m_sMphone As String
        Private m_sTel As String

        Public Property PMMID() As Integer
            Get
                Return m_iPMMID
            End Get
            Set(ByVal Value As Integer)
                m_iPMMID = Value
            End Set
        End Property
        Public Property PMID() As Integer
            Get
                Return m_iPMID
            End Get
            Set(ByVal Value As Integer)
                m_iPMID = Value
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
        Public Property Mode() As String
            Get
                Return m_sMode
            End Get
            Set(ByVal Value As String)
                m_sMode = Value
            End Set
        End Property
        Public Property MailType() As Short
            Get
                Return m_iMailType
            End Get
            Set(ByVal Value As Short)
                m_iMailType = Value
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
        Public Property ProcessDesc() As String
            Get
                Return m_sProcessDesc
            End Get
            Set(ByVal Value As String)
                m_sProcessDesc = Value
            End Set
        End Property
        Public Property Receiver() As String
            Get
                Return m_sReceiver
            End Get
            Set(ByVal Value As String)
                m_sReceiver = Value
            End Set
        End Property
        Public Property UID() As Integer
            Get
                Return m_iUID
            End Get
            Set(ByVal Value As Integer)
                m_iUID = Value
            End Set
        End Property
        Public Property IsAnswer() As Short
            Get
                Return m_iIsAnswer
            End Get
            Set(ByVal Value As Short)
                m_iIsAnswer = Value
            End Set
        End Property
        Public Property Days() As Short
            Get
                Return m_iDays
            End Get
            Set(ByVal Value As Short)
                m_iDays = Value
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
        Public Property Tel() As String
            Get
                Return m_sTel
            End Get
            Set(ByVal Value As String)
                m_sTel = Value
            End Set
        End Property
        ''' <summary>
        ''' MailType and IsAnswer go out as SmallInt here, against TinyInt in Cls_UpdateMailTo. A
        ''' value such as 300 can be sent through this class but not through that one.
        ''' </summary>
        Public Function UpdateProcessMMailto(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "UpdateProcessMMailto")
            With cmmdata.Parameters
                .Add("@PMMID", SqlDbType.Int).Value = m_iPMMID
                .Add("@PMID", SqlDbType.Int).Value = m_iPMID
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@Mode", SqlDbType.VarChar).Value = m_sMode
                .Add("@MailType", SqlDbType.SmallInt).Value = m_iMailType
                .Add("@Process", SqlDbType.VarChar).Value = m_sProcess
                .Add("@ProcessDesc", SqlDbType.VarChar).Value = m_sProcessDesc
                .Add("@Receiver", SqlDbType.VarChar).Value = m_sReceiver
                .Add("@UID", SqlDbType.Int).Value = m_iUID
                .Add("@IsAnswer", SqlDbType.SmallInt).Value = m_iIsAnswer
                .Add("@Days", SqlDbType.SmallInt).Value = m_iDays
                .Add("@SMS", SqlDbType.SmallInt).Value = m_iSMS
                .Add("@Mphone", SqlDbType.VarChar).Value = m_sMphone
                .Add("@Tel", SqlDbType.VarChar).Value = m_sTel
            End With
            cmmEnd(UpdateProcessMMailto)
        End Function
    End Class

    ''' <summary>
    ''' Sends a process model row, keyed by PMID, to UpdateProcessModel and returns a DataTable. The
    ''' row carries a subject, a tag, a UID, a sequence, a PMUID and a description.
    ''' </summary>
    Public Class Cls_UpdateProcessModel
        Inherits ClToMod.ClsAcNew
        Private m_iPMID As Integer
        Private m_sSubject As String
        Private m_sTag As String
        Private m_iUID As Integer
        Private m_iSequence As Short
        Private m_iPMUID As Integer
        Private m_sDesc As String
        Public Property PMID() As Integer
            Get
                Return m_iPMID
            End Get
            Set(ByVal Value As Integer)
                m_iPMID = Value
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
        Public Property Tag() As String
            Get
                Return m_sTag
            End Get
            Set(ByVal Value As String)
                m_sTag = Value
            End Set
        End Property
        Public Property UID() As Integer
            Get
                Return m_iUID
            End Get
            Set(ByVal Value As Integer)
                m_iUID = Value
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
        Public Property PMUID() As Integer
            Get
                Return m_iPMUID
            End Get
            Set(ByVal Value As Integer)
                m_iPMUID = Value
            End Set
        End Property
        Public Property Desc() As String
            Get
                Return m_sDesc
            End Get
            Set(ByVal Value As String)
                m_sDesc = Value
            End Set
        End Property
        ''' <summary>
        ''' The Integer fields go out as Int and Sequence as SmallInt, matching their types. The
        ''' three text fields are sized by their own length.
        ''' </summary>
        Public Function UpdateProcessModel(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "UpdateProcessModel")
            With cmmdata.Parameters
                .Add("@PMID", SqlDbType.Int).Value = m_iPMID
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Tag", SqlDbType.VarChar).Value = m_sTag
                .Add("@UID", SqlDbType.Int).Value = m_iUID
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@PMUID", SqlDbType.Int).Value = m_iPMUID
                .Add("@Desc", SqlDbType.VarChar).Value = m_sDesc
            End With
            cmmEnd(UpdateProcessModel)
        End Function
    End Class

    ''' <summary>
    ''' Sends a ProcessState value for one Batch and Sequence pair to updateprocessstate, with
    ''' MailID sent as NULL unless it has been set.
    ''' </summary>
    Public Class Cls_UpdateProcessState
        Inherits ClToMod.ClsAcNec
        Private m_iBatch As Short
        Private m_iSequence As Short
        Private m_iProcessState As Short
        Private m_iMailID As Long = -1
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
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Public Property ProcessState() As Short
            Get
                Return m_iProcessState
            End Get
            Set(ByVal Value As Short)
                m_iProcessState = Value
            End Set
        End Property
        Public Property MailID() As Long
            Get
                Return m_iMailID
            End Get
            Set(ByVal Value As Long)
                m_iMailID = Value
            End Set
        End Property
        ''' <summary>
        ''' Example: MailID left at -1 sends NULL, and MailID 1001 sends 1001. Batch, Sequence and
        ''' ProcessState are Shorts sent as SmallInt, so they always carry a number.
        ''' </summary>
        Public Function UpdateProcessState(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "updateprocessstate")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@ProcessState", SqlDbType.SmallInt).Value = m_iProcessState
                .Add("@MailID", SqlDbType.BigInt).Value = IIf(m_iMailID = -1, DBNull.Value, m_iMailID)
            End With
            cmmEnd(UpdateProcessState)
        End Function
    End Class

    ''' <summary>
    ''' Sends Prop and PropSub to UpdateProp. The literal text "null" stands for SQL NULL in either
    ''' field.
    ''' </summary>
    Public Class Cls_UpdateProp
        Inherits ClToMod.ClsAcNec
        ''' <summary>
        ''' Both fields start as the text "null", which UpdateProp turns into SQL NULL. Leaving a
        ''' property unset therefore sends NULL rather than leaving the parameter unsupplied.
        ''' </summary>
        Private m_sProp As String = "null"
        Private m_sPropSub As String = "null"

        Public Property Prop() As String
            Get
                Return m_sProp
            End Get
            Set(ByVal Value As String)
                m_sProp = Value
            End Set
        End Property

        Public Property PropSub() As String
            Get
                Return m_sPropSub
            End Get
            Set(ByVal Value As String)
                m_sPropSub = Value
            End Set
        End Property

        ''' <summary>
        ''' The comparison lowercases first, so "null", "NULL" and "Null" all become DBNull.Value,
        ''' while text such as "nulls" or " null" is sent as is. Neither property may be set to
        ''' Nothing: ToLower would then be called on a null reference and throw a
        ''' NullReferenceException before cmmEnd is reached.
        ''' </summary>
        Public Function UpdateProp(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateProp")
            cmmdata.Parameters.Add("@Prop", SqlDbType.VarChar).Value = IIf(m_sProp.ToLower = "null", DBNull.Value, m_sProp)
            cmmdata.Parameters.Add("@PropSub", SqlDbType.VarChar).Value = IIf(m_sPropSub.ToLower = "null", DBNull.Value, m_sPropSub)
            cmmEnd(UpdateProp)
        End Function
    End Class

    ''' <summary>
    ''' Sends a MailID and a PMID, both Long values as BigInt, to UpdatePModelForm and returns a
    ''' DataTable.
    ''' </summary>
    Public Class Cls_UpdatePModelForm
        Inherits ClToMod.ClsAcNec
        Private m_iMailID As Long
        Private m_iPMID As Long
        Public Property MailID() As Long
            Get
                Return m_iMailID
            End Get
            Set(ByVal Value As Long)
                m_iMailID = Value
            End Set
        End Property
        Public Property PMID() As Long
            Get
                Return m_iPMID
            End Get
            Set(ByVal Value As Long)
                m_iPMID = Value
            End Set
        End Property
        Public Function UpdatePModelForm(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "UpdatePModelForm")
            cmmdata.Parameters.Add("@MailID", SqlDbType.BigInt).Value = m_iMailID
            cmmdata.Parameters.Add("@PMID", SqlDbType.BigInt).Value = m_iPMID
            ' The two empty argument slots leave cmmEnd's optional second and third parameters at
            ' their declared defaults, while 999 is given as the fourth. UpdateCatalog,
            ' UpdateRegUserInfo and UpdateUserUseInfo also pass 999 in that position.
            cmmEnd(UpdatePModelForm, , , 999)
        End Function
    End Class

    ''' <summary>
    ''' Sends QZH with its QZName and Description, all as VarChar, to UpdateQZH.
    ''' </summary>
    Public Class Cls_UpdateQZH
        Inherits ClToMod.ClsAcNew
        Private m_sQZH As String
        Private m_sQZName As String
        Private m_sDescription As String
        Public Property QZH() As String
            Get
                Return m_sQZH
            End Get
            Set(ByVal Value As String)
                m_sQZH = Value
            End Set
        End Property
        Public Property QZName() As String
            Get
                Return m_sQZName
            End Get
            Set(ByVal Value As String)
                m_sQZName = Value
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
        Public Function UpdateQZH(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateQZH")
            With cmmdata.Parameters
                .Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
                .Add("@QZName", SqlDbType.VarChar).Value = m_sQZName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdateQZH)
        End Function
    End Class

    ''' <summary>
    ''' Carries the same seventeen profile fields as Cls_UpdateUserUseInfo, with the same parameter
    ''' names, plus Ver and UpdateUID. Both classes target one procedure, so a field added to or
    ''' renamed in one has to be matched in the other.
    ''' </summary>
    Public Class Cls_UpdateRegUserInfo
        Inherits ClToMod.ClsAcNec
        Private m_sUserName As String
        Private m_sUserCName As String
        Private m_sEmail As String
        Private m_sSFZ As String
        Private m_sBGDH As String
        Private m_sJTDH As String
        Private m_sYDDH As String
        Private m_sGZDW As String
        Private m_sDWDZ As String
        Private m_sDWYB As String
        Private m_sSZBM As String
        Private m_sDRZW As String
        Private m_sJTDZ As String
        Private m_sJTYB As String
        Private m_sDescription As String
        Private m_sXingBie As String
        ''' <summary>
        ''' Holds the birth date as text. The BirthDay property is DateTime, so the setter converts
        ''' the date to a string and the getter converts it back, both through VB's implicit
        ''' conversions.
        ''' </summary>
        Private m_sBirthDay As String  '日期
        Private m_sVer As String '版本
        ''' <summary>
        ''' Only a value above 0 is appended to m_sPassword. The default 0 and any negative number
        ''' add nothing.
        ''' </summary>
        Private m_iUpdateUID As Integer '执行用户号

        Public Property UserName() As String
            Get
                Return m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property
        Public Property UserCName() As String
            Get
                Return m_sUserCName
            End Get
            Set(ByVal Value As String)
                m_sUserCName = Value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return m_sEmail
            End Get
            Set(ByVal Value As String)
                m_sEmail = Value
            End Set
        End Property
        Public Property SFZ() As String
            Get
                Return m_sSFZ
            End Get
            Set(ByVal Value As String)
                m_sSFZ = Value
            End Set
        End Property
        Public Property BGDH() As String
            Get
                Return m_sBGDH
            End Get
            Set(ByVal Value As String)
                m_sBGDH = Value
            End Set
        End Property
        Public Property JTDH() As String
            Get
                Return m_sJTDH
            End Get
            Set(ByVal Value As String)
                m_sJTDH = Value
            End Set
        End Property
        Public Property YDDH() As String
            Get
                Return m_sYDDH
            End Get
            Set(ByVal Value As String)
                m_sYDDH = Value
            End Set
        End Property
        Public Property GZDW() As String
            Get
                Return m_sGZDW
            End Get
            Set(ByVal Value As String)
                m_sGZDW = Value
            End Set
        End Property
        Public Property DWDZ() As String
            Get
                Return m_sDWDZ
            End Get
            Set(ByVal Value As String)
                m_sDWDZ = Value
            End Set
        End Property
        Public Property DWYB() As String
            Get
                Return m_sDWYB
            End Get
            Set(ByVal Value As String)
                m_sDWYB = Value
            End Set
        End Property
        Public Property SZBM() As String
            Get
                Return m_sSZBM
            End Get
            Set(ByVal Value As String)
                m_sSZBM = Value
            End Set
        End Property
        Public Property DRZW() As String
            Get
                Return m_sDRZW
            End Get
            Set(ByVal Value As String)
                m_sDRZW = Value
            End Set
        End Property
        Public Property JTDZ() As String
            Get
                Return m_sJTDZ
            End Get
            Set(ByVal Value As String)
                m_sJTDZ = Value
            End Set
        End Property
        Public Property JTYB() As String
            Get
                Return m_sJTYB
            End Get
            Set(ByVal Value As String)
                m_sJTYB = Value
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
        Public Property XingBie() As String
            Get
                Return m_sXingBie
            End Get
            Set(ByVal Value As String)
                m_sXingBie = Value
            End Set
        End Property
        Public Property BirthDay() As DateTime
            Get
                Return m_sBirthDay
            End Get
            Set(ByVal Value As DateTime)
                m_sBirthDay = Value
            End Set
        End Property
        Public Property Ver() As String
            Get
                Return m_sVer
            End Get
            Set(ByVal Value As String)
                m_sVer = Value
            End Set
        End Property
        Public Property UpdateUID() As Integer
            Get
                Return m_iUpdateUID
            End Get
            Set(ByVal Value As Integer)
                m_iUpdateUID = Value
            End Set
        End Property
        ''' <summary>
        ''' Calls the same procedure as Cls_UpdateUserUseInfo, "UpdateUserUseInfo". This version
        ''' also carries Ver and UpdateUID, inside m_sPassword rather than as parameters.
        ''' </summary>
        Public Function UpdateRegUserInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            ' Example: Password 'pw' and Ver '2.1' give 'pw,###2.1'. With UpdateUID 7 the next
            ' line makes it 'pw,###2.1,#$#7', and with UpdateUID 0 it stays 'pw,###2.1'. Both
            ' lines run before cmmStar.
            m_sPassword = Password & ",###" & m_sVer
            If m_iUpdateUID > 0 Then m_sPassword = IIf(m_sPassword.Length > 0, m_sPassword, Password) & ",#$#" & m_iUpdateUID
            cmmStar(cnndata, "UpdateUserUseInfo")
            With cmmdata.Parameters
                .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                .Add("@UserCName", SqlDbType.VarChar).Value = m_sUserCName
                .Add("@Email", SqlDbType.VarChar).Value = m_sEmail
                .Add("@SFZ", SqlDbType.VarChar).Value = m_sSFZ
                .Add("@BGDH", SqlDbType.VarChar).Value = m_sBGDH
                .Add("@JTDH", SqlDbType.VarChar).Value = m_sJTDH
                .Add("@YDDH", SqlDbType.VarChar).Value = m_sYDDH
                .Add("@GZDW", SqlDbType.VarChar).Value = m_sGZDW
                .Add("@DWDZ", SqlDbType.VarChar).Value = m_sDWDZ
                .Add("@DWYB", SqlDbType.VarChar).Value = m_sDWYB
                .Add("@SZBM", SqlDbType.VarChar).Value = m_sSZBM
                .Add("@DRZW", SqlDbType.VarChar).Value = m_sDRZW
                .Add("@JTDZ", SqlDbType.VarChar).Value = m_sJTDZ
                .Add("@JTYB", SqlDbType.VarChar).Value = m_sJTYB
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@XingBie", SqlDbType.VarChar).Value = m_sXingBie
                ' The parameter is DateTime but receives the text held in m_sBirthDay, so
                ' SqlClient has to convert that string back to a date when the command is
                ' prepared.
                .Add("@BirthDay", SqlDbType.DateTime).Value = m_sBirthDay
            End With
            ' The extra cmmEnd values here, 2, 16 and 999, differ from the 1, 0 and 999 that
            ' Cls_UpdateUserUseInfo passes for the same procedure. The two calls are not
            ' interchangeable even though their parameters match.
            cmmEnd(UpdateRegUserInfo, (2), (16), 999)
        End Function
    End Class

    ''' <summary>
    ''' Sends a single RelaInfo text value to UpdateRelaInfo.
    ''' </summary>
    Public Class Cls_UpdateRelaInfo
        Inherits ClToMod.ClsAcNec
        Private m_sRelaInfo As String
        Public Property RelaInfo() As String
            Get
                Return m_sRelaInfo
            End Get
            Set(ByVal Value As String)
                m_sRelaInfo = Value
            End Set
        End Property
        Public Function UpdateRelaInfo(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateRelaInfo")
            cmmdata.Parameters.Add("@RelaInfo", SqlDbType.VarChar).Value = m_sRelaInfo
            cmmEnd(UpdateRelaInfo)
        End Function

    End Class

    ''' <summary>
    ''' Sends RptCID, RptName, Sx, Tag and Description to UpdateRpt.
    ''' </summary>
    Public Class Cls_UpdateRpt
        Inherits ClToMod.ClsAcNec
        Private m_iRptCID As Integer
        Private m_sRptName As String
        Private m_iSx As Integer
        Private m_sTag As String
        Private m_sDescription As String
        Public Property RptCID() As Integer
            Get
                Return m_iRptCID
            End Get
            Set(ByVal Value As Integer)
                m_iRptCID = Value
            End Set
        End Property
        Public Property RptName() As String
            Get
                Return m_sRptName
            End Get
            Set(ByVal Value As String)
                m_sRptName = Value
            End Set
        End Property
        Public Property Sx() As Integer
            Get
                Return m_iSx
            End Get
            Set(ByVal Value As Integer)
                m_iSx = Value
            End Set
        End Property
        Public Property Tag() As String
            Get
                Return m_sTag
            End Get
            Set(ByVal Value As String)
                m_sTag = Value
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
        Public Function UpdateRpt(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateRpt")
            With cmmdata.Parameters
                .Add("@RptID", SqlDbType.Int).Value = m_iRptCID
                .Add("@RptName", SqlDbType.VarChar).Value = m_sRptName
                .Add("@Sx", SqlDbType.Int).Value = m_iSx
                .Add("@Tag", SqlDbType.VarChar).Value = m_sTag
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdateRpt)
        End Function

    End Class

    ''' <summary>
    ''' Sends a search word, a date range, five small flag values, an order string, a CategoryID and
    ''' a description to UpdateSearchPara.
    ''' </summary>
    Public Class Cls_UpdateSearchPara
        Inherits ClToMod.ClsAcNec
        Private m_sSearchWord As String
        ''' <summary>
        ''' Both dates have to be set. A Date left at its default falls below the range
        ''' SqlDbType.DateTime accepts. The class does not check that StartDate comes before
        ''' EndDate.
        ''' </summary>
        Private m_dStartDate As Date
        Private m_dEndDate As Date
        ''' <summary>
        ''' A Short despite the s prefix. Like OtherField, Category and Catalog, it goes out as
        ''' TinyInt, so these four accept only 0 to 255, while XMLa goes out as SmallInt with the
        ''' full Short range.
        ''' </summary>
        Private m_sFullText As Short
        Private m_iOtherField As Short
        Private m_iCategory As Short
        Private m_iCatalog As Short
        Private m_iXMLa As Short
        Private m_sStrOrder As String
        ''' <summary>
        ''' An Integer sent as BigInt. This is a widening step, so every Integer value fits.
        ''' </summary>
        Private m_iCategoryID As Integer
        Private m_sDesc As String
        Public Property SearchWord() As String
            Get
                Return m_sSearchWord
            End Get
            Set(ByVal Value As String)
                m_sSearchWord = Value
            End Set
        End Property
        Public Property StartDate() As Date
            Get
                Return m_dStartDate
            End Get
            Set(ByVal Value As Date)
                m_dStartDate = Value
            End Set
        End Property
        Public Property EndDate() As Date
            Get
                Return m_dEndDate
            End Get
            Set(ByVal Value As Date)
                m_dEndDate = Value
            End Set
        End Property
        Public Property FullText() As Short
            Get
                Return m_sFullText
            End Get
            Set(ByVal Value As Short)
                m_sFullText = Value
            End Set
        End Property
        Public Property OtherField() As Short
            Get
                Return m_iOtherField
            End Get
            Set(ByVal Value As Short)
                m_iOtherField = Value
            End Set
        End Property
        Public Property Category() As Short
            Get
                Return m_iCategory
            End Get
            Set(ByVal Value As Short)
                m_iCategory = Value
            End Set
        End Property
        Public Property Catalog() As Short
            Get
                Return m_iCatalog
            End Get
            Set(ByVal Value As Short)
                m_iCatalog = Value
            End Set
        End Property
        Public Property XMLa() As Short
            Get
                Return m_iXMLa
            End Get
            Set(ByVal Value As Short)
                m_iXMLa = Value
            End Set
        End Property
        Public Property StrOrder() As String
            Get
                Return m_sStrOrder
            End Get
            Set(ByVal Value As String)
                m_sStrOrder = Value
            End Set
        End Property
        Public Property CategoryID() As Integer
            Get
                Return m_iCategoryID
            End Get
            Set(ByVal Value As Integer)
                m_iCategoryID = Value
            End Set
        End Property
        Public Property Desc() As String
            Get
                Return m_sDesc
            End Get
            Set(ByVal Value As String)
                m_sDesc = Value
            End Set
        End Property
        ''' <summary>
        ''' The parameter types differ from the field types: four Shorts are narrowed to TinyInt and
        ''' CategoryID is widened to BigInt. Any change to a field's type has to be checked against
        ''' its parameter type here.
        ''' </summary>
        Public Function UpdateSearchPara(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateSearchPara")
            With cmmdata.Parameters
                .Add("@SearchWord", SqlDbType.VarChar).Value = m_sSearchWord
                .Add("@StartDate", SqlDbType.DateTime).Value = m_dStartDate
                .Add("@EndDate", SqlDbType.DateTime).Value = m_dEndDate
                .Add("@FullText", SqlDbType.TinyInt).Value = m_sFullText
                .Add("@OtherField", SqlDbType.TinyInt).Value = m_iOtherField
                .Add("@Category", SqlDbType.TinyInt).Value = m_iCategory
                .Add("@Catalog", SqlDbType.TinyInt).Value = m_iCatalog
                .Add("@XMLa", SqlDbType.SmallInt).Value = m_iXMLa
                .Add("@StrOrder", SqlDbType.VarChar).Value = m_sStrOrder
                .Add("@CategoryID", SqlDbType.BigInt).Value = m_iCategoryID
                .Add("@Desc", SqlDbType.VarChar).Value = m_sDesc
            End With
            cmmEnd(UpdateSearchPara)
        End Function
    End Class

    ''' <summary>
    ''' Sends one setting name, its value and a RightCode to "UpdateQuatatix_Sys".
    ''' </summary>
    Public Class Cls_UpdateQuatatix_Sys
        Inherits ClToMod.ClsAcNew
        Private m_sInfoName As String
        Private m_sInfoValue As String
        Private m_iRightCode As Integer
        Public Property InfoName() As String
            Get
                Return m_sInfoName
            End Get
            Set(ByVal Value As String)
                m_sInfoName = Value
            End Set
        End Property
        Public Property InfoValue() As String
            Get
                Return m_sInfoValue
            End Get
            Set(ByVal Value As String)
                m_sInfoValue = Value
            End Set
        End Property
        Public Property RightCode() As Integer
            Get
                Return m_iRightCode
            End Get
            Set(ByVal Value As Integer)
                m_iRightCode = Value
            End Set
        End Property
        ''' <summary>
        ''' InfoName and InfoValue go out as VarChar sized by their own text, and RightCode goes out
        ''' as Int. The class passes RightCode through without checking it.
        ''' </summary>
        Public Function UpdateQuatatix_Sys(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateQuatatix_Sys")
            cmmdata.Parameters.Add("@InfoName", SqlDbType.VarChar).Value = m_sInfoName
            cmmdata.Parameters.Add("@InfoValue", SqlDbType.VarChar).Value = m_sInfoValue
            cmmdata.Parameters.Add("@RightCode", SqlDbType.Int).Value = m_iRightCode
            cmmEnd(UpdateQuatatix_Sys)
        End Function
    End Class

    ''' <summary>
    ''' Sends one State value, as SmallInt, to UpdateState.
    ''' </summary>
    Public Class Cls_UpdateState
        Inherits ClToMod.ClsAcNec
        Private m_iState As Short
        Public Property State() As Short
            Get
                Return m_iState
            End Get
            Set(ByVal Value As Short)
                m_iState = Value
            End Set
        End Property
        Public Function UpdateState(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateState")
            cmmdata.Parameters.Add("@State", SqlDbType.SmallInt).Value = m_iState
            cmmEnd(UpdateState)
        End Function
    End Class

    ''' <summary>
    ''' Same shape as Cls_UpdateDB_Sequence, with a method also named CopyCatalog, but it runs
    ''' UpdateSVR_Sequence and sends its IDs as SmallInt.
    ''' </summary>
    Public Class Cls_UpdateSVR_Sequence
        Inherits ClToMod.ClsAcNew
        Private m_iFromID As Integer
        Private m_iToID As Integer

        Public Property FromID() As Integer
            Get
                Return m_iFromID
            End Get
            Set(ByVal Value As Integer)
                m_iFromID = Value
            End Set
        End Property

        Public Property ToID() As Integer
            Get
                Return m_iToID
            End Get
            Set(ByVal Value As Integer)
                m_iToID = Value
            End Set
        End Property

        Public Function CopyCatalog(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateSVR_Sequence")
            ' FromID and ToID are Integers but go out as SmallInt, which holds -32768 to 32767. An
            ' ID of 40000 cannot be carried here, whereas Cls_UpdateDB_Sequence sends the same
            ' values as Int.
            cmmdata.Parameters.Add("@FromID", SqlDbType.SmallInt).Value = m_iFromID
            cmmdata.Parameters.Add("@ToID", SqlDbType.SmallInt).Value = m_iToID
            cmmEnd(CopyCatalog)
        End Function
    End Class

    ''' <summary>
    ''' Sends two text values, Para1 and Para2, to updateusermq and returns a DataTable.
    ''' </summary>
    Public Class Cls_UpdateUserMQ
        Inherits ClToMod.ClsAcNew

        Private m_sPara1 As String
        Private m_sPara2 As String
        Public Property Para1() As String
            Get
                Return m_sPara1
            End Get
            Set(ByVal Value As String)
                m_sPara1 = Value
            End Set
        End Property
        Public Property Para2() As String
            Get
                Return m_sPara2
            End Get
            Set(ByVal Value As String)
                m_sPara2 = Value
            End Set
        End Property
        Public Function UpdateUserMQ(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "updateusermq")
            cmmdata.Parameters.Add("@Para1", SqlDbType.VarChar).Value = m_sPara1
            cmmdata.Parameters.Add("@Para2", SqlDbType.VarChar).Value = m_sPara2
            cmmEnd(UpdateUserMQ)
        End Function
    End Class

    ''' <summary>
    ''' Sends a user's profile fields to UpdateUserUseInfo and returns a DataTable. BirthDay is held
    ''' as a Date here, while Cls_UpdateRegUserInfo keeps it as text.
    ''' </summary>
    Public Class Cls_UpdateUserUseInfo
        Inherits ClToMod.ClsAcNec
        Private m_sUserName As String
        Private m_sUserCName As String
        Private m_sEmail As String
        Private m_sSFZ As String
        Private m_sBGDH As String
        Private m_sJTDH As String
        Private m_sYDDH As String
        Private m_sGZDW As String
        Private m_sDWDZ As String
        Private m_sDWYB As String
        Private m_sSZBM As String
        Private m_sDRZW As String
        Private m_sJTDZ As String
        Private m_sJTYB As String
        Private m_sDescription As String
        Private m_sXingBie As String
        ''' <summary>
        ''' A Date left unset holds its default, which is below the range of SqlDbType.DateTime, so
        ''' BirthDay needs a real date before the call.
        ''' </summary>
        Private m_dBirthDay As Date  '日期

        Public Property UserName() As String
            Get
                Return m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property
        Public Property UserCName() As String
            Get
                Return m_sUserCName
            End Get
            Set(ByVal Value As String)
                m_sUserCName = Value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return m_sEmail
            End Get
            Set(ByVal Value As String)
                m_sEmail = Value
            End Set
        End Property
        Public Property SFZ() As String
            Get
                Return m_sSFZ
            End Get
            Set(ByVal Value As String)
                m_sSFZ = Value
            End Set
        End Property
        Public Property BGDH() As String
            Get
                Return m_sBGDH
            End Get
            Set(ByVal Value As String)
                m_sBGDH = Value
            End Set
        End Property
        Public Property JTDH() As String
            Get
                Return m_sJTDH
            End Get
            Set(ByVal Value As String)
                m_sJTDH = Value
            End Set
        End Property
        Public Property YDDH() As String
            Get
                Return m_sYDDH
            End Get
            Set(ByVal Value As String)
                m_sYDDH = Value
            End Set
        End Property
        Public Property GZDW() As String
            Get
                Return m_sGZDW
            End Get
            Set(ByVal Value As String)
                m_sGZDW = Value
            End Set
        End Property
        Public Property DWDZ() As String
            Get
                Return m_sDWDZ
            End Get
            Set(ByVal Value As String)
                m_sDWDZ = Value
            End Set
        End Property
        Public Property DWYB() As String
            Get
                Return m_sDWYB
            End Get
            Set(ByVal Value As String)
                m_sDWYB = Value
            End Set
        End Property
        Public Property SZBM() As String
            Get
                Return m_sSZBM
            End Get
            Set(ByVal Value As String)
                m_sSZBM = Value
            End Set
        End Property
        Public Property DRZW() As String
            Get
                Return m_sDRZW
            End Get
            Set(ByVal Value As String)
                m_sDRZW = Value
            End Set
        End Property
        Public Property JTDZ() As String
            Get
                Return m_sJTDZ
            End Get
            Set(ByVal Value As String)
                m_sJTDZ = Value
            End Set
        End Property
        Public Property JTYB() As String
            Get
                Return m_sJTYB
            End Get
            Set(ByVal Value As String)
                m_sJTYB = Value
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
        Public Property XingBie() As String
            Get
                Return m_sXingBie
            End Get
            Set(ByVal Value As String)
                m_sXingBie = Value
            End Set
        End Property
        Public Property BirthDay() As Date
            Get
                Return m_dBirthDay
            End Get
            Set(ByVal Value As Date)
                m_dBirthDay = Value
            End Set
        End Property
        ''' <summary>
        ''' Unlike Cls_UpdateRegUserInfo, nothing is written to m_sPassword before cmmStar. The
        ''' command carries only the seventeen profile parameters.
        ''' </summary>
        Public Function UpdateUserUseInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "UpdateUserUseInfo")
            With cmmdata.Parameters
                .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                .Add("@UserCName", SqlDbType.VarChar).Value = m_sUserCName
                .Add("@Email", SqlDbType.VarChar).Value = m_sEmail
                .Add("@SFZ", SqlDbType.VarChar).Value = m_sSFZ
                .Add("@BGDH", SqlDbType.VarChar).Value = m_sBGDH
                .Add("@JTDH", SqlDbType.VarChar).Value = m_sJTDH
                .Add("@YDDH", SqlDbType.VarChar).Value = m_sYDDH
                .Add("@GZDW", SqlDbType.VarChar).Value = m_sGZDW
                .Add("@DWDZ", SqlDbType.VarChar).Value = m_sDWDZ
                .Add("@DWYB", SqlDbType.VarChar).Value = m_sDWYB
                .Add("@SZBM", SqlDbType.VarChar).Value = m_sSZBM
                .Add("@DRZW", SqlDbType.VarChar).Value = m_sDRZW
                .Add("@JTDZ", SqlDbType.VarChar).Value = m_sJTDZ
                .Add("@JTYB", SqlDbType.VarChar).Value = m_sJTYB
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@XingBie", SqlDbType.VarChar).Value = m_sXingBie
                .Add("@BirthDay", SqlDbType.DateTime).Value = m_dBirthDay
            End With
            ' Passes 1, 0 and 999 to cmmEnd after the result. These values go with this class's
            ' call to the shared procedure.
            cmmEnd(UpdateUserUseInfo, (1), (0), 999)
        End Function
    End Class

    ''' <summary>
    ''' Sends a Taken value for one Batch and Sequence pair to UpdateTaken, using the same -1 MailID
    ''' marker as Cls_UpdateProcessState.
    ''' </summary>
    Public Class Cls_UpdateTaken
        Inherits ClToMod.ClsAcNec
        Private m_iBatch As Short
        Private m_iSequence As Short
        Private m_iTaken As Short
        Private m_iMailID As Long = -1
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
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Public Property Taken() As Short
            Get
                Return m_iTaken
            End Get
            Set(ByVal Value As Short)
                m_iTaken = Value
            End Set
        End Property
        Public Property MailID() As Long
            Get
                Return m_iMailID
            End Get
            Set(ByVal Value As Long)
                m_iMailID = Value
            End Set
        End Property
        ''' <summary>
        ''' Example: Taken 1 for Batch 3 and Sequence 8, with MailID left at -1, sends 3, 8, 1 and
        ''' NULL. Once MailID is set, its number replaces NULL.
        ''' </summary>
        Public Function UpdateTaken(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateTaken")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@Taken", SqlDbType.SmallInt).Value = m_iTaken
                .Add("@MailID", SqlDbType.BigInt).Value = IIf(m_iMailID = -1, DBNull.Value, m_iMailID)
            End With
            cmmEnd(UpdateTaken)
        End Function
    End Class

    ''' <summary>
    ''' Sends Tier and Tier_Sequence to UpdateTier, with 0 in either field meaning SQL NULL.
    ''' </summary>
    Public Class Cls_UpdateTier
        Inherits ClToMod.ClsAcNec

        Private m_iTier As Short
        Private m_iTier_Sequence As Short

        Public Property Tier() As Short
            Get
                Return m_iTier
            End Get
            Set(ByVal Value As Short)
                m_iTier = Value
            End Set
        End Property
        Public Property Tier_Sequence() As Short
            Get
                Return m_iTier_Sequence
            End Get
            Set(ByVal Value As Short)
                m_iTier_Sequence = Value
            End Set
        End Property

        Public Function UpdateTier(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateTier")
            ' 0 is the marker here, not -1. A Tier or Tier_Sequence of 0 goes out as NULL, so 0
            ' itself cannot be stored. Example: Tier 3 with Tier_Sequence left at 0 sends 3 and
            ' NULL.
            cmmdata.Parameters.Add("@Tier", SqlDbType.SmallInt).Value = IIf(m_iTier = 0, DBNull.Value, m_iTier)
            cmmdata.Parameters.Add("@Tier_Sequence", SqlDbType.SmallInt).Value = IIf(m_iTier_Sequence = 0, DBNull.Value, m_iTier_Sequence)
            cmmEnd(UpdateTier)
        End Function
    End Class

    ''' <summary>
    ''' Sends FromCID and ToCID to UpdateTier_Sequence.
    ''' </summary>
    Public Class Cls_UpdateTier_Sequence
        Inherits ClToMod.ClsAcNew
        Private m_iFromCID As Integer
        Private m_iToCID As Integer

        Public Property FromCID() As Integer
            Get
                Return m_iFromCID
            End Get
            Set(ByVal Value As Integer)
                m_iFromCID = Value
            End Set
        End Property

        Public Property ToCID() As Integer
            Get
                Return m_iToCID
            End Get
            Set(ByVal Value As Integer)
                m_iToCID = Value
            End Set
        End Property

        ''' <summary>
        ''' Both IDs are Integers sent as Int, so the full Integer range fits, unlike the SmallInt
        ''' IDs of Cls_UpdateSVR_Sequence.
        ''' </summary>
        Public Function UpdateTier_Sequence(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateTier_Sequence")
            cmmdata.Parameters.Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
            cmmdata.Parameters.Add("@ToCID", SqlDbType.Int).Value = m_iToCID
            cmmEnd(UpdateTier_Sequence)
        End Function
    End Class

    ''' <summary>
    ''' Sends the CIDs string as one VarChar parameter to UpdateToBL. The class neither splits nor
    ''' checks it, so its layout is whatever the procedure reads from it.
    ''' </summary>
    Public Class Cls_UpdateToBL
        Inherits ClToMod.ClsAcNew
        Private m_sCIDs As String

        Public Property CIDs() As String
            Get
                Return m_sCIDs
            End Get
            Set(ByVal Value As String)
                m_sCIDs = Value
            End Set
        End Property

        Public Function UpdateToBL(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateToBL")
            cmmdata.Parameters.Add("@CIDs", SqlDbType.VarChar).Value = m_sCIDs
            cmmEnd(UpdateToBL)
        End Function
    End Class

    ''' <summary>
    ''' Same shape as Cls_UpdateToBL: one CIDs string, passed unchanged, but to the procedure
    ''' UpdateToFL.
    ''' </summary>
    Public Class Cls_UpdateToFL
        Inherits ClToMod.ClsAcNew
        Private m_sCIDs As String

        Public Property CIDs() As String
            Get
                Return m_sCIDs
            End Get
            Set(ByVal Value As String)
                m_sCIDs = Value
            End Set
        End Property

        Public Function UpdateToFL(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateToFL")
            cmmdata.Parameters.Add("@CIDs", SqlDbType.VarChar).Value = m_sCIDs
            cmmEnd(UpdateToFL)
        End Function
    End Class

    Public Class Cls_UpdateUser
        Inherits ClToMod.ClsAcNew
        Private m_iUid As Integer  '用户ID
        Private m_sName As String '姓名
        Private m_sCName As String
        Private m_sAddress As String  '地址
        Private m_sZip As String  '邮编
        Private m_sTel As String  '电话
        Private m_sMailBox As String  '电子信箱
        Private m_sEmail As String
        Private m_sUserPassword As String  '用户密码
        Private m_sDescription As String  '用户描述
        Private m_iPw As Short    '密级

        Public Property Uid() As Integer
            Get
                Return m_iUid
            End Get
            Set(ByVal Value As Integer)
                m_iUid = Value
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
        Public Property CName() As String
            Get
                Return m_sCName
            End Get
            Set(ByVal Value As String)
                m_sCName = Value
            End Set
        End Property
        Public Property Address() As String
            Get
                Return m_sAddress
            End Get
            Set(ByVal Value As String)
                m_sAddress = Value
            End Set
        End Property

        Public Property Zip() As String
            Get
                Return m_sZip
            End Get
            Set(ByVal Value As String)
                m_sZip = Value
            End Set
        End Property
        Public Property Tel() As String
            Get
                Return m_sTel
            End Get
            Set(ByVal Value As String)
                m_sTel = Value
            End Set
        End Property
        Public Property MailBox() As String
            Get
                Return m_sMailBox
            End Get
            Set(ByVal Value As String)
                m_sMailBox = Value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return m_sEmail
            End Get
            Set(ByVal Value As String)
                m_sEmail = Value
            End Set
        End Property
        Public Property UserPassword() As String
            Get
                Return m_sUserPassword
            End Get
            Set(ByVal Value As String)
                m_sUserPassword = Value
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

        Public Property Pw() As Short
            Get
                Return m_iPw
            End Get
            Set(ByVal Value As Short)
                m_iPw = Value
            End Set
        End Property
        ''' <summary>
        ''' Uid goes out as Int and Pw as SmallInt, matching their field types. Every text field is
        ''' VarChar sized by its own length.
        ''' </summary>
        Public Function UpdateUser(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "UpdateUser")
            With cmmdata.Parameters
                .Add("@Uid", SqlDbType.Int).Value = m_iUid
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@CName", SqlDbType.VarChar).Value = m_sCName
                .Add("@Address", SqlDbType.VarChar).Value = m_sAddress
                .Add("@Zip", SqlDbType.VarChar).Value = m_sZip
                .Add("@Tel", SqlDbType.VarChar).Value = m_sTel
                .Add("@MailBox", SqlDbType.VarChar).Value = m_sMailBox
                .Add("@Email", SqlDbType.VarChar).Value = m_sEmail
                .Add("@UserPslwd", SqlDbType.VarChar).Value = m_sUserPassword
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@Pw", SqlDbType.SmallInt).Value = m_iPw

            End With
            ' Passes 1 and 9 to cmmEnd after the result, without the 999 that some other calls in
            ' this module add.
            cmmEnd(UpdateUser, (1), (9))
        End Function
    End Class

    ''' <summary>
    ''' Sends a Warning value for one Batch and Sequence pair to UpdateWarning. Unlike the
    ''' MailID-bearing classes, it has no NULL marker.
    ''' </summary>
    Public Class Cls_UpdateWarning
        Inherits ClToMod.ClsAcNec
        Private m_iBatch As Short
        Private m_iSequence As Short
        Private m_iWarning As Short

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
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Public Property Warning() As Short
            Get
                Return m_iWarning
            End Get
            Set(ByVal Value As Short)
                m_iWarning = Value
            End Set
        End Property

        ''' <summary>
        ''' All three values are Shorts sent as SmallInt, so each is sent as its number, 0 included.
        ''' </summary>
        Public Function UpdateWarning(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateWarning")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@Warning", SqlDbType.SmallInt).Value = m_iWarning
            End With
            cmmEnd(UpdateWarning)
        End Function
    End Class

    ''' <summary>
    ''' Sends a ZTC entry keyed by ZTCID, with its ZTC text, Gfc, FLH and Description, all as
    ''' VarChar, to UpdateZTC.
    ''' </summary>
    Public Class Cls_UpdateZTC
        Inherits ClToMod.ClsAcNew
        Private m_sZTCID As String    '专题ID
        Private m_sZTC As String    '专题
        Private m_sGfc As String    '归档册
        Private m_sFLH As String      '分类号
        Private m_sDescription As String    '说明
        Public Property ZTCID() As String
            Get
                Return m_sZTCID
            End Get
            Set(ByVal Value As String)
                m_sZTCID = Value
            End Set
        End Property

        Public Property ZTC() As String
            Get
                Return m_sZTC
            End Get
            Set(ByVal Value As String)
                m_sZTC = Value
            End Set
        End Property
        Public Property Gfc() As String
            Get
                Return m_sGfc
            End Get
            Set(ByVal Value As String)
                m_sGfc = Value
            End Set
        End Property
        Public Property FLH() As String
            Get
                Return m_sFLH
            End Get
            Set(ByVal Value As String)
                m_sFLH = Value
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
        ''' <summary>
        ''' ZTCID is text, not a number, so an identifier such as '012' keeps its leading zero when
        ''' sent.
        ''' </summary>
        Public Function UpdateZTC(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "UpdateZTC")
            With cmmdata.Parameters
                .Add("@ZTCID", SqlDbType.VarChar).Value = m_sZTCID
                .Add("@ZTC", SqlDbType.VarChar).Value = m_sZTC
                .Add("@Gfc", SqlDbType.VarChar).Value = m_sGfc
                .Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription

            End With
            cmmEnd(UpdateZTC)
        End Function
    End Class
End Module
