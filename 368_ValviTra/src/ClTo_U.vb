' Wraps database update routines, one class per routine, for catalog entries, lookup tables, mail
' records, reports and user details. Each class keeps its routine's inputs in private fields
' behind properties, and its single method sends them as typed parameters. Each method first calls
' cmmStar with the caller's connection and the routine name, then adds parameters to cmmdata, then
' passes its own result variable to cmmEnd with two numbers; whatever that variable holds
' afterwards is returned. Several fields use markers (-1, 0 or the text "null") that become DBNull
' before sending. Two methods temporarily extend the shared ClsAcNew.m_sPassword with
' ",###"-joined extras around the call and put the old value back afterwards.
Imports System.Data.SqlClient
Imports ClToMod
Imports ClToMod.ClsAcNew
Imports ClToMod.ClsAcNec
''' <summary>
''' Members of a VB Module are shared and can be named without the module prefix, so the nested Cls_
''' classes are normally used by their own names.
''' </summary>
Public Module ClTo_U
#Region "附加功能"
    ''' <summary>
    ''' Holds one ID for UnDeleteCatalog, and its method returns a DataTable rather than an Integer.
    ''' </summary>
    Public Class Cls_UnDeleteCatalog : Inherits ClsAcNew
        Protected m_iID As Integer '要恢复的编目ID
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal value As Integer)
                m_iID = value
            End Set
        End Property
        ''' <summary>
        ''' ID goes as an Int parameter. Because m_iID starts at 0, calling without setting ID sends
        ''' 0, not NULL.
        ''' </summary>
        Public Function UnDeleteCatalog(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "UnDeleteCatalog")
            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID
            ' Inside a VB function its own name is the result variable, so this hands that
            ' variable to cmmEnd. Nothing assigns it afterwards, so its value after cmmEnd is what
            ' the caller gets.
            cmmEnd(UnDeleteCatalog, 1, 0)
        End Function
    End Class
    Public Class Cls_UniqueID : Inherits ClsAcNex
        Private m_sTableName As String
        Public Property TableName() As String
            Get
                Return m_sTableName
            End Get
            Set(ByVal Value As String)
                m_sTableName = Value
            End Set
        End Property
        Public Function UniqueID(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UniqueID")
            With cmmdata.Parameters
                ' VarChar parameters here are added without a size, so SqlClient takes the length
                ' from each value. A String left as Nothing makes the Value null, which SqlClient
                ' sends as the parameter's default rather than as SQL NULL.
                .Add("@TableName", SqlDbType.VarChar).Value = m_sTableName
                ' The output parameter gets no input value; it is read only after cmmEnd, in the
                ' check below.
                .Add("@ID", SqlDbType.Int).Direction = ParameterDirection.Output
                cmmEnd(UniqueID, 1, 0)
                ' A nonzero result needs the routine to have set @ID, because CInt cannot convert
                ' DBNull.Value.
                If UniqueID <> 0 Then UniqueID = CInt(.Item("@ID").Value)
            End With
        End Function
    End Class
    ''' <summary>
    ''' Sends a from and a to archive number, both as text, to UpdateArchiveNO.
    ''' </summary>
    Public Class Cls_UpdateArchiveNO : Inherits ClsAcNec
        Private m_sFromArchiveNO As String '原归档号
        Private m_sToArchiveNO As String
        Public Property FromArchiveNO() As String
            Get
                Return m_sFromArchiveNO
            End Get
            Set(ByVal value As String)
                m_sFromArchiveNO = value
            End Set
        End Property
        Public Property ToArchiveNO() As String
            Get
                Return m_sToArchiveNO
            End Get
            Set(ByVal value As String)
                m_sToArchiveNO = value
            End Set
        End Property

        ''' <summary>
        ''' Neither value is compared with the other or checked for emptiness here, so identical or
        ''' blank numbers still reach the routine.
        ''' </summary>
        Public Function UpdateArchiveNO(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateArchiveNO")
            cmmdata.Parameters.Add("@FromArchiveNO", SqlDbType.VarChar).Value = m_sFromArchiveNO
            cmmdata.Parameters.Add("@ToArchiveNO", SqlDbType.VarChar).Value = m_sToArchiveNO
            cmmEnd(UpdateArchiveNO, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Carries one author record keyed by ID, with seven text fields, and writes it in a single
    ''' UpdateAuthor call.
    ''' </summary>
    Public Class Cls_UpdateAuthor : Inherits ClsAcNew
        Private m_iID As Integer '编号
        Private m_sAuthor As String '姓名
        Private m_sAddress As String '通信地址
        Private m_sZip As String '邮编
        Private m_sTel As String '电话
        Private m_sMailBox As String '邮箱
        Private m_sEmail As String 'email
        Private m_sRelation As String '关系
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal value As Integer)
                m_iID = value
            End Set
        End Property
        Public Property Author() As String
            Get
                Return m_sAuthor
            End Get
            Set(ByVal value As String)
                m_sAuthor = value
            End Set
        End Property
        Public Property Address() As String
            Get
                Return m_sAddress
            End Get
            Set(ByVal value As String)
                m_sAddress = value
            End Set
        End Property
        Public Property Zip() As String
            Get
                Return m_sZip
            End Get
            Set(ByVal value As String)
                m_sZip = value
            End Set
        End Property
        Public Property Tel() As String
            Get
                Return m_sTel
            End Get
            Set(ByVal value As String)
                m_sTel = value
            End Set
        End Property
        Public Property MailBox() As String
            Get
                Return m_sMailBox
            End Get
            Set(ByVal value As String)
                m_sMailBox = value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return m_sEmail
            End Get
            Set(ByVal value As String)
                m_sEmail = value
            End Set
        End Property
        Public Property Relation() As String
            Get
                Return m_sRelation
            End Get
            Set(ByVal value As String)
                m_sRelation = value
            End Set
        End Property
        ''' <summary>
        ''' ID travels as Int and the other seven as VarChar. Each name added here must match a
        ''' parameter of UpdateAuthor exactly, because a renamed property does not rename its
        ''' parameter.
        ''' </summary>
        Public Function UpdateAuthor(ByRef cnndata As SqlConnection) As Integer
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
            cmmEnd(UpdateAuthor, 1, 0)
        End Function

    End Class
    ''' <summary>
    ''' Sets BGQX as text for the given ID. Cls_UpdateCatalog sends a BGQX of its own as SmallInt,
    ''' so the two routines take it in different types.
    ''' </summary>
    Public Class Cls_UpdateBGQX : Inherits ClsAcNew
        Private m_iID As Integer '编号
        Private m_sBGQX As String
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal value As Integer)
                m_iID = value
            End Set
        End Property
        Public Property BGQX() As String
            Get
                Return m_sBGQX
            End Get
            Set(ByVal value As String)
                m_sBGQX = value
            End Set
        End Property
        ''' <summary>
        ''' ID 0 is sent as the number 0, because nothing in this method maps it to NULL.
        ''' </summary>
        Public Function UpdateBGQX(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateBGQX")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@BGQX", SqlDbType.VarChar).Value = m_sBGQX
            End With
            cmmEnd(UpdateBGQX, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Passes a from/to pair of Int IDs to UpdateDB_Sequence. Its method is named CopyCatalog, as
    ''' is the one in Cls_UpdateSVR_Sequence, though each calls a different routine.
    ''' </summary>
    Public Class Cls_UpdateDB_Sequence : Inherits ClsAcNew
        Private m_iFromID As Integer
        Private m_iToID As Integer
        Public Property FromID() As Integer
            Get
                Return m_iFromID
            End Get
            Set(ByVal value As Integer)
                m_iFromID = value
            End Set
        End Property
        Public Property ToID() As Integer
            Get
                Return m_iToID
            End Get
            Set(ByVal value As Integer)
                m_iToID = value
            End Set
        End Property
        ''' <summary>
        ''' Both values go as Int, so any Integer fits. Compare Cls_UpdateSVR_Sequence, which sends
        ''' the same kind of pair as SmallInt.
        ''' </summary>
        Public Function CopyCatalog(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateDB_Sequence")
            cmmdata.Parameters.Add("@FromID", SqlDbType.Int).Value = m_iFromID
            cmmdata.Parameters.Add("@ToID", SqlDbType.Int).Value = m_iToID
            cmmEnd(CopyCatalog, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Same shape as Cls_UpdateDB_Sequence, but it calls UpdateSVR_Sequence and narrows the IDs to
    ''' SmallInt.
    ''' </summary>
    Public Class Cls_UpdateSVR_Sequence : Inherits ClsAcNew
        Private m_iFromID As Integer
        Private m_iToID As Integer
        Public Property FromID() As Integer
            Get
                Return m_iFromID
            End Get
            Set(ByVal value As Integer)
                m_iFromID = value
            End Set
        End Property
        Public Property ToID() As Integer
            Get
                Return m_iToID
            End Get
            Set(ByVal value As Integer)
                m_iToID = value
            End Set
        End Property
        ''' <summary>
        ''' FromID and ToID are stored as Integer but declared SmallInt here, so they must stay
        ''' within -32768 to 32767. A value such as 40000 cannot be converted when the command is
        ''' sent.
        ''' </summary>
        Public Function CopyCatalog(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateSVR_Sequence")
            cmmdata.Parameters.Add("@FromID", SqlDbType.SmallInt).Value = m_iFromID
            cmmdata.Parameters.Add("@ToID", SqlDbType.SmallInt).Value = m_iToID
            cmmEnd(CopyCatalog, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Writes a byte block, together with ID, Suffix, Batch and Temp, through
    ''' UpdateFileTempContent. The field types follow the SQL types: Long to BigInt, Short to
    ''' SmallInt, Byte() to Image.
    ''' </summary>
    Public Class Cls_UpdateFileTempContent : Inherits ClsAcNew
        Private m_iID As Long
        Private m_sSuffix As String
        Private m_iBatch As Short
        Private m_sTemp As String
        ''' <summary>
        ''' The setter stores the array reference it is given, not a copy. Changes the caller makes
        ''' to that array before UpdateFileTempContent runs are what get sent.
        ''' </summary>
        Private m_mblock As Byte()
        Public Property ID() As Long
            Get
                Return m_iID
            End Get
            Set(ByVal value As Long)
                m_iID = value
            End Set
        End Property
        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal value As String)
                m_sSuffix = value
            End Set
        End Property
        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal value As Short)
                m_iBatch = value
            End Set
        End Property
        Public Property Temp() As String
            Get
                Return m_sTemp
            End Get
            Set(ByVal value As String)
                m_sTemp = value
            End Set
        End Property
        Public Property block() As Byte()
            Get
                Return m_mblock
            End Get
            Set(ByVal value As Byte())
                m_mblock = value
            End Set
        End Property
        Public Function UpdateFileTempContent(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateFileTempContent")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.BigInt).Value = m_iID
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Temp", SqlDbType.VarChar).Value = m_sTemp
                ' The whole array travels in this one Image parameter. The class adds no splitting
                ' or length check of its own.
                .Add("@block", SqlDbType.Image).Value = m_mblock
            End With
            cmmEnd(UpdateFileTempContent, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends a maximum and a minimum quantity, both Short and SmallInt. Nothing here checks that
    ''' MaxQuantity is at least MinQuantity, so any ordering rule is left to updateGoodsMaxMin.
    ''' </summary>
    Public Class Cls_UpdateGoodsMaxMin : Inherits ClsAcNec
        Private m_iMaxQuantity As Short
        Private m_iMinQuantity As Short
        Public Property MaxQuantity() As Short
            Get
                Return m_iMaxQuantity
            End Get
            Set(ByVal value As Short)
                m_iMaxQuantity = value
            End Set
        End Property
        Public Property MinQuantity() As Short
            Get
                Return m_iMinQuantity
            End Get
            Set(ByVal value As Short)
                m_iMinQuantity = value
            End Set
        End Property
        Public Function UpdateGoodsMaxMin(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "updateGoodsMaxMin")
            cmmdata.Parameters.Add("@MaxQuantity", SqlDbType.SmallInt).Value = m_iMaxQuantity
            cmmdata.Parameters.Add("@MinQuantity", SqlDbType.SmallInt).Value = m_iMinQuantity
            cmmEnd(UpdateGoodsMaxMin, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends Batch, Sequence and a MailToTime string to updatemailtotime, with MailID optional.
    ''' </summary>
    Public Class Cls_UpdateMailToTime : Inherits ClsAcNec
        Private m_iBatch As Short
        Private m_iSequence As Short
        ''' <summary>
        ''' Despite the m_d prefix this is a String sent as VarChar, so any date formatting is
        ''' settled by the caller before MailToTime is set.
        ''' </summary>
        Private m_dMailToTime As String
        Private m_iMailID As Integer = -1
        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal value As Short)
                m_iBatch = value
            End Set
        End Property
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal value As Short)
                m_iSequence = value
            End Set
        End Property
        Public Property MailToTime() As String
            Get
                Return m_dMailToTime
            End Get
            Set(ByVal value As String)
                m_dMailToTime = value
            End Set
        End Property
        Public Property MailID() As Integer
            Get
                Return m_iMailID
            End Get
            Set(ByVal value As Integer)
                m_iMailID = value
            End Set
        End Property
        Public Function UpdateMailtoTime(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "updatemailtotime")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@MailToTime", SqlDbType.VarChar).Value = m_dMailToTime
                ' Example: MailID left at -1 sends DBNull.Value, while MailID = 25 sends 25. IIf
                ' evaluates both branches and returns Object, which is harmless here because both
                ' branches are plain values.
                .Add("@MailID", SqlDbType.Int).Value = IIf(m_iMailID = -1, DBNull.Value, m_iMailID)
            End With
            cmmEnd(UpdateMailtoTime, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Same Batch, Sequence and MailID shape as Cls_UpdateMailToTime, carrying a SmallInt
    ''' ProcessState to updateprocessstate instead of a time string.
    ''' </summary>
    Public Class Cls_UpdateProcessState : Inherits ClsAcNec
        Private m_iBatch As Short
        Private m_iSequence As Short
        Private m_iProcessState As Short
        ''' <summary>
        ''' Starts at -1, so an instance that never sets MailID sends NULL. Fields keep their values
        ''' between calls, so a reused instance sends whatever MailID was last set.
        ''' </summary>
        Private m_iMailID As Integer = -1
        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal value As Short)
                m_iBatch = value
            End Set
        End Property
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal value As Short)
                m_iSequence = value
            End Set
        End Property
        Public Property ProcessState() As Short
            Get
                Return m_iProcessState
            End Get
            Set(ByVal value As Short)
                m_iProcessState = value
            End Set
        End Property
        Public Property MailID() As Integer
            Get
                Return m_iMailID
            End Get
            Set(ByVal value As Integer)
                m_iMailID = value
            End Set
        End Property
        Public Function UpdateProcessState(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "updateprocessstate")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@ProcessState", SqlDbType.SmallInt).Value = m_iProcessState
                .Add("@MailID", SqlDbType.Int).Value = IIf(m_iMailID = -1, DBNull.Value, m_iMailID)
            End With
            cmmEnd(UpdateProcessState, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' The third class with the Batch, Sequence and MailID pattern; here the extra SmallInt sent is
    ''' Taken.
    ''' </summary>
    Public Class Cls_UpdateTaken : Inherits ClsAcNec
        Private m_iBatch As Short
        Private m_iSequence As Short
        Private m_iTaken As Short
        Private m_iMailID As Integer = -1
        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal value As Short)
                m_iBatch = value
            End Set
        End Property
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal value As Short)
                m_iSequence = value
            End Set
        End Property
        Public Property Taken() As Short
            Get
                Return m_iTaken
            End Get
            Set(ByVal value As Short)
                m_iTaken = value
            End Set
        End Property
        Public Property MailID() As Integer
            Get
                Return m_iMailID
            End Get
            Set(ByVal value As Integer)
                m_iMailID = value
            End Set
        End Property
        Public Function UpdateTaken(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateTaken")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@Taken", SqlDbType.SmallInt).Value = m_iTaken
                ' As in the two classes above, only -1 maps to NULL. Any other MailID, including
                ' 0, is sent as a number.
                .Add("@MailID", SqlDbType.Int).Value = IIf(m_iMailID = -1, DBNull.Value, m_iMailID)
            End With
            cmmEnd(UpdateTaken, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Like Cls_UpdateTaken but without MailID: only Batch, Sequence and Warning are sent, all as
    ''' SmallInt.
    ''' </summary>
    Public Class Cls_UpdateWarning : Inherits ClsAcNec
        Private m_iBatch As Short
        Private m_iSequence As Short
        Private m_iWarning As Short
        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal value As Short)
                m_iBatch = value
            End Set
        End Property
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal value As Short)
                m_iSequence = value
            End Set
        End Property
        Public Property Warning() As Short
            Get
                Return m_iWarning
            End Get
            Set(ByVal value As Short)
                m_iWarning = value
            End Set
        End Property
        ''' <summary>
        ''' Every field defaults to 0 and is sent even when never set, because no marker here maps
        ''' to NULL.
        ''' </summary>
        Public Function UpdateWarning(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateWarning")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@Warning", SqlDbType.SmallInt).Value = m_iWarning
            End With
            cmmEnd(UpdateWarning, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends Mode as its only parameter. The four text settings are not parameters; they are
    ''' appended to the shared ClsAcNew.m_sPassword for the length of the call.
    ''' </summary>
    Public Class Cls_UpdateMode : Inherits ClsAcNec
        Private m_iMode As Short
        Private m_sSuff_GD As String
        Private m_sWs_JH As String
        Private m_sLJFS_JH As String
        Private m_sBHFS_JH As String
        Public Property Mode() As Short
            Get
                Return m_iMode
            End Get
            Set(ByVal value As Short)
                m_iMode = value
            End Set
        End Property
        Public Property Suff_GD() As String
            Get
                Return m_sSuff_GD
            End Get
            Set(ByVal value As String)
                m_sSuff_GD = value
            End Set
        End Property
        Public Property Ws_JH() As String
            Get
                Return m_sWs_JH
            End Get
            Set(ByVal value As String)
                m_sWs_JH = value
            End Set
        End Property
        Public Property LJFS_JH() As String
            Get
                Return m_sLJFS_JH
            End Get
            Set(ByVal value As String)
                m_sLJFS_JH = value
            End Set
        End Property
        Public Property BHFS_JH() As String
            Get
                Return m_sBHFS_JH
            End Get
            Set(ByVal value As String)
                m_sBHFS_JH = value
            End Set
        End Property
        Public Function UpdateMode(ByRef cnndata As SqlConnection) As Integer
            ' Saves the current shared value first so the last line can put it back. m_sPassword
            ' is reached through the class name, so it is one value seen by every instance, not a
            ' per-object field.
            Dim sOldPassword As String = ClsAcNew.m_sPassword
            ' Example: with m_sPassword "k", Suff_GD "a", Ws_JH "3", LJFS_JH "b" and BHFS_JH "c",
            ' the value during the call is "k,###a,3,b,c". The four values are only comma-joined,
            ' so a comma inside one of them shifts the ones after it.
            ClsAcNew.m_sPassword = sOldPassword & ",###" & m_sSuff_GD & "," & m_sWs_JH & "," & m_sLJFS_JH & "," & m_sBHFS_JH
            ' cmmStar runs only after the extended value is in place, so anything reading
            ' m_sPassword during cmmStar or cmmEnd sees the extended form.
            cmmStar(cnndata, "UpdateMode")
            cmmdata.Parameters.Add("@Mode", SqlDbType.SmallInt).Value = m_iMode
            cmmEnd(UpdateMode, 1, 0)
            ' Puts the saved value back. This line runs only when cmmEnd returns normally, and
            ' while the call is in progress any other user of the shared field also sees the
            ' extended value.
            ClsAcNew.m_sPassword = sOldPassword
        End Function
    End Class
#End Region
#Region "t_Catalog表的内容"
    ''' <summary>
    ''' Holds the editable fields of one catalog entry and sends all sixteen in one updatecatalog
    ''' call, returning a DataTable.
    ''' </summary>
    Public Class Cls_UpdateCatalog : Inherits ClsAcNec
        Private m_sSubject As String
        Private m_sTag As String
        ''' <summary>
        ''' Kept as String despite the m_d prefix and sent as VarChar, so the routine receives the
        ''' date text exactly as set, with no Date conversion in between.
        ''' </summary>
        Private m_dFileDate As String
        Private m_sAuthor As String '编制人
        Private m_iMjID As Short
        Private m_sEmergency As String
        Private m_iQuantity As Short
        ''' <summary>
        ''' Pages uses 0 to mean "none given": UpdateCatalog sends NULL instead of 0, so a real page
        ''' count of zero cannot be stored through this class.
        ''' </summary>
        Private m_iPages As Short
        Private m_sGeogID As String
        Private m_sQZH As String
        Private m_sZTC As String
        Private m_sFLH As String
        Private m_sDescription As String
        Private m_iBGQX As Short
        Private m_sRela As String
        Private m_iState As Short
        Public Property Subject() As String
            Get
                Return m_sSubject
            End Get
            Set(ByVal value As String)
                m_sSubject = value
            End Set
        End Property
        Public Property Tag() As String
            Get
                Return m_sTag
            End Get
            Set(ByVal value As String)
                m_sTag = value
            End Set
        End Property
        Public Property FileDate() As String
            Get
                Return m_dFileDate
            End Get
            Set(ByVal value As String)
                m_dFileDate = value
            End Set
        End Property
        Public Property Author() As String
            Get
                Return m_sAuthor
            End Get
            Set(ByVal value As String)
                m_sAuthor = value
            End Set
        End Property
        Public Property MjID() As Short
            Get
                Return m_iMjID
            End Get
            Set(ByVal value As Short)
                m_iMjID = value
            End Set
        End Property
        Public Property Emergency() As String
            Get
                Return m_sEmergency
            End Get
            Set(ByVal value As String)
                m_sEmergency = value
            End Set
        End Property
        Public Property Quantity() As Short
            Get
                Return m_iQuantity
            End Get
            Set(ByVal value As Short)
                m_iQuantity = value
            End Set
        End Property
        Public Property Pages() As Short
            Get
                Return m_iPages
            End Get
            Set(ByVal value As Short)
                m_iPages = value
            End Set
        End Property
        Public Property GeogID() As String
            Get
                Return m_sGeogID
            End Get
            Set(ByVal value As String)
                m_sGeogID = value
            End Set
        End Property
        Public Property QZH() As String
            Get
                Return m_sQZH
            End Get
            Set(ByVal value As String)
                m_sQZH = value
            End Set
        End Property
        Public Property ZTC() As String
            Get
                Return m_sZTC
            End Get
            Set(ByVal value As String)
                m_sZTC = value
            End Set
        End Property
        Public Property FLH() As String
            Get
                Return m_sFLH
            End Get
            Set(ByVal value As String)
                m_sFLH = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property
        Public Property BGQX() As Short
            Get
                Return m_iBGQX
            End Get
            Set(ByVal value As Short)
                m_iBGQX = value
            End Set
        End Property
        Public Property Rela() As String
            Get
                Return m_sRela
            End Get
            Set(ByVal value As String)
                m_sRela = value
            End Set
        End Property
        Public Property State() As Short
            Get
                Return m_iState
            End Get
            Set(ByVal value As Short)
                m_iState = value
            End Set
        End Property
        ''' <summary>
        ''' Only Pages gets a NULL mapping; every other Short is sent as its value, so an unset
        ''' MjID, Quantity, BGQX or State goes as 0. Example: Pages 0 sends DBNull.Value, and Pages
        ''' 12 sends 12.
        ''' </summary>
        Public Function UpdateCatalog(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "updatecatalog")
            With cmmdata.Parameters
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
                .Add("@MjID", SqlDbType.SmallInt).Value = m_iMjID
                .Add("@Emergency", SqlDbType.VarChar).Value = m_sEmergency
                .Add("@Quantity", SqlDbType.SmallInt).Value = m_iQuantity
                .Add("@BGQX", SqlDbType.SmallInt).Value = m_iBGQX
                .Add("@Rela", SqlDbType.VarChar).Value = m_sRela
                .Add("@State", SqlDbType.SmallInt).Value = m_iState
                .Add("@Pages", SqlDbType.SmallInt).Value = IIf(m_iPages = 0, DBNull.Value, m_iPages)
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Tag", SqlDbType.VarChar).Value = m_sTag
                .Add("@FileDate", SqlDbType.VarChar).Value = m_dFileDate
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
                .Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
                .Add("@ZTC", SqlDbType.VarChar).Value = m_sZTC
                .Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' Unlike the 1, 0 pair most methods here pass, this call gives cmmEnd 8 and 15.
            cmmEnd(UpdateCatalog, 8, 15)
        End Function
    End Class
    ''' <summary>
    ''' Carries a single SmallInt to UpdateState. Its default of 0 is sent as a number.
    ''' </summary>
    Public Class Cls_UpdateState : Inherits ClsAcNec
        Private m_iState As Short
        Public Property State() As Short
            Get
                Return m_iState
            End Get
            Set(ByVal value As Short)
                m_iState = value
            End Set
        End Property
        Public Function UpdateState(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateState")
            cmmdata.Parameters.Add("@State", SqlDbType.SmallInt).Value = m_iState
            cmmEnd(UpdateState, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends Prop and PropSub, each optional. The text "null", not Nothing, is the marker for SQL
    ''' NULL.
    ''' </summary>
    Public Class Cls_UpdateProp : Inherits ClsAcNec
        ''' <summary>
        ''' Both fields start as the text "null", so an instance whose properties are never set
        ''' sends NULL for both parameters.
        ''' </summary>
        Private m_sProp As String = "null"
        Private m_sPropSub As String = "null"
        Public Property Prop() As String
            Get
                Return m_sProp
            End Get
            Set(ByVal value As String)
                m_sProp = value
            End Set
        End Property
        Public Property PropSub() As String
            Get
                Return m_sPropSub
            End Get
            Set(ByVal value As String)
                m_sPropSub = value
            End Set
        End Property
        Public Function UpdateProp(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateProp")
            ' The value is lowercased before the check, so "null", "NULL" and "Null" all become
            ' DBNull.Value, while "" is sent as an empty string. Prop must not be Nothing, because
            ' ToLower is called on it.
            cmmdata.Parameters.Add("@Prop", SqlDbType.VarChar).Value = IIf(m_sProp.ToLower() = "null", DBNull.Value, m_sProp)
            cmmdata.Parameters.Add("@PropSub", SqlDbType.VarChar).Value = IIf(m_sPropSub.ToLower() = "null", DBNull.Value, m_sPropSub)
            cmmEnd(UpdateProp, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends one VarChar, RelaInfo, to UpdateRelaInfo and returns the Integer result.
    ''' </summary>
    Public Class Cls_UpdateRelaInfo : Inherits ClsAcNec
        Private m_sRelaInfo As String
        Public Property RelaInfo() As String
            Get
                Return m_sRelaInfo
            End Get
            Set(ByVal value As String)
                m_sRelaInfo = value
            End Set
        End Property
        Public Function UpdateRelaInfo(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateRelaInfo")
            cmmdata.Parameters.Add("@RelaInfo", SqlDbType.VarChar).Value = m_sRelaInfo
            cmmEnd(UpdateRelaInfo, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends FromCID and ToCID, both as Int, to UpdateTier_Sequence.
    ''' </summary>
    Public Class Cls_UpdateTier_Sequence : Inherits ClsAcNew
        Private m_iFromCID As Integer
        Private m_iToCID As Integer
        Public Property FromCID() As Integer
            Get
                Return m_iFromCID
            End Get
            Set(ByVal value As Integer)
                m_iFromCID = value
            End Set
        End Property
        Public Property ToCID() As Integer
            Get
                Return m_iToCID
            End Get
            Set(ByVal value As Integer)
                m_iToCID = value
            End Set
        End Property
        Public Function UpdateTier_Sequence(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateTier_Sequence")
            cmmdata.Parameters.Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
            cmmdata.Parameters.Add("@ToCID", SqlDbType.Int).Value = m_iToCID
            cmmEnd(UpdateTier_Sequence, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends a single CIDs string to UpdateToBL. The class does not split or check it, so the text
    ''' arrives exactly as set.
    ''' </summary>
    Public Class Cls_UpdateToBL : Inherits ClsAcNew
        Private m_sCIDs As String
        Public Property CIDs() As String
            Get
                Return m_sCIDs
            End Get
            Set(ByVal value As String)
                m_sCIDs = value
            End Set
        End Property
        Public Function UpdateToBL(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateToBL")
            cmmdata.Parameters.Add("@CIDs", SqlDbType.VarChar).Value = m_sCIDs
            cmmEnd(UpdateToBL, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Same shape as Cls_UpdateToBL; only the routine name, UpdateToFL, differs.
    ''' </summary>
    Public Class Cls_UpdateToFL : Inherits ClsAcNew
        Private m_sCIDs As String
        Public Property CIDs() As String
            Get
                Return m_sCIDs
            End Get
            Set(ByVal value As String)
                m_sCIDs = value
            End Set
        End Property
        Public Function UpdateToFL(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateToFL")
            cmmdata.Parameters.Add("@CIDs", SqlDbType.VarChar).Value = m_sCIDs
            cmmEnd(UpdateToFL, 1, 0)
        End Function
    End Class
#End Region
#Region "Rpt_xx表的内容"
    ''' <summary>
    ''' Writes a report's name, Sx, Tag and Description together with its ID through UpdateRpt.
    ''' </summary>
    Public Class Cls_UpdateRpt : Inherits ClsAcNec
        Private m_iRptCID As Integer
        Private m_sRptName As String
        Private m_iSx As Integer
        Private m_sTag As String
        Private m_sDescription As String
        Public Property RptCID() As Integer
            Get
                Return m_iRptCID
            End Get
            Set(ByVal value As Integer)
                m_iRptCID = value
            End Set
        End Property
        Public Property RptName() As String
            Get
                Return m_sRptName
            End Get
            Set(ByVal value As String)
                m_sRptName = value
            End Set
        End Property
        Public Property Sx() As Integer
            Get
                Return m_iSx
            End Get
            Set(ByVal value As Integer)
                m_iSx = value
            End Set
        End Property
        Public Property Tag() As String
            Get
                Return m_sTag
            End Get
            Set(ByVal value As String)
                m_sTag = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property
        Public Function UpdateRpt(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateRpt")
            With cmmdata.Parameters
                .Add("@RptID", SqlDbType.Int).Value = m_iRptCID
                .Add("@RptName", SqlDbType.VarChar).Value = m_sRptName
                .Add("@Sx", SqlDbType.Int).Value = m_iSx
                .Add("@Tag", SqlDbType.VarChar).Value = m_sTag
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdateRpt, 1, 0)
        End Function
    End Class
#End Region
#Region "Other表的内容"
#Region "t_OtherField表"
    ''' <summary>
    ''' Sends Sequence, OldSequence and four text values to UpdateOtherField.
    ''' </summary>
    Public Class Cls_UpdateOtherField : Inherits ClsAcNec
        ''' <summary>
        ''' -1 means "not given" for both Sequence and OldSequence. Each is checked separately, so
        ''' one can be NULL while the other carries a number.
        ''' </summary>
        Private m_iSequence As Short = -1 '序号
        Private m_iOldSequence As Short = -1 '原序号
        Private m_sName As String '名称
        Private m_sOfType As String '类别
        Private m_sSubItems As String '子项目
        Private m_sValue As String '内容
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal value As Short)
                m_iSequence = value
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
            Set(ByVal value As String)
                m_sName = value
            End Set
        End Property
        Public Property OfType() As String
            Get
                Return m_sOfType
            End Get
            Set(ByVal value As String)
                m_sOfType = value
            End Set
        End Property
        Public Property SubItems() As String
            Get
                Return m_sSubItems
            End Get
            Set(ByVal value As String)
                m_sSubItems = value
            End Set
        End Property
        Public Property Value() As String
            Get
                Return m_sValue
            End Get
            Set(ByVal value As String)
                m_sValue = value
            End Set
        End Property
        Public Function UpdateOtherField(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateOtherField")
            With cmmdata.Parameters
                ' Example: Sequence 3 with OldSequence left at -1 sends 3 and NULL; setting both
                ' to 5 sends 5 and 5. A real sequence of -1 cannot be sent.
                .Add("@Sequence", SqlDbType.SmallInt).Value = IIf(m_iSequence = -1, DBNull.Value, m_iSequence)
                .Add("@OldSequence", SqlDbType.SmallInt).Value = IIf(m_iOldSequence = -1, DBNull.Value, m_iOldSequence)
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@OfType", SqlDbType.VarChar).Value = m_sOfType
                .Add("@SubItems", SqlDbType.VarChar).Value = m_sSubItems
                .Add("@Value", SqlDbType.VarChar).Value = m_sValue
            End With
            cmmEnd(UpdateOtherField, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Carries only From values (database name, server name and CID) to UpdateOtherFieldRefers. The
    ''' two names are plain VarChar text and are not checked here.
    ''' </summary>
    Public Class Cls_UpdateOtherFieldRefers : Inherits ClsAcNec
        Private m_sFromDatabaseName As String '原资料库名
        Private m_sFromServerName As String
        Private m_iFromCID As Integer '原编目ID
        Public Property FromDatabaseName() As String
            Get
                Return m_sFromDatabaseName
            End Get
            Set(ByVal value As String)
                m_sFromDatabaseName = value
            End Set
        End Property
        Public Property FromServerName() As String
            Get
                Return m_sFromServerName
            End Get
            Set(ByVal value As String)
                m_sFromServerName = value
            End Set
        End Property
        Public Property FromCID() As Integer
            Get
                Return m_iFromCID
            End Get
            Set(ByVal value As Integer)
                m_iFromCID = value
            End Set
        End Property
        Public Function UpdateOtherFieldRefers(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateOtherFieldRefers")
            With cmmdata.Parameters
                .Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
                .Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
                .Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
            End With
            cmmEnd(UpdateOtherFieldRefers, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' A narrower form of Cls_UpdateOtherField that sends just a Sequence and a Value. Here
    ''' Sequence has no -1 marker, so an unset Sequence goes as 0.
    ''' </summary>
    Public Class Cls_UpdateOtherFieldValue : Inherits ClsAcNec

        Private m_iSequence As Short '序号

        Private m_sValue As String '内容
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal value As Short)
                m_iSequence = value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return m_sValue
            End Get
            Set(ByVal value As String)
                m_sValue = value
            End Set
        End Property
        Public Function UpdateOtherFieldValue(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateOtherFieldValue")
            cmmdata.Parameters.Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence

            cmmdata.Parameters.Add("@Value", SqlDbType.VarChar).Value = m_sValue
            cmmEnd(UpdateOtherFieldValue, 1, 0)
        End Function
    End Class
#End Region
#Region "t_Mj表"
    ''' <summary>
    ''' Sends MjID as Int along with a name and description. Cls_UpdateCatalog holds MjID as Short
    ''' and sends it as SmallInt, so a value used in both must fit the smaller range.
    ''' </summary>
    Public Class Cls_UpdateMj : Inherits ClsAcNew
        Private m_iMjID As Integer '密级值
        Private m_sName As String '密级名称
        Private m_sDescription As String '描述，说明
        Public Property MjID() As Integer
            Get
                Return m_iMjID
            End Get
            Set(ByVal value As Integer)
                m_iMjID = value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return m_sName
            End Get
            Set(ByVal value As String)
                m_sName = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property
        Public Function UpdateMj(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateMj")
            With cmmdata.Parameters
                .Add("@MjID", SqlDbType.Int).Value = m_iMjID
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdateMj, 1, 0)
        End Function

    End Class
#End Region
#Region "t_FLH表"
    ''' <summary>
    ''' Sends FLH, FLName and Description, all as VarChar, to UpdateFLH. FLH is text here, as it is
    ''' in Cls_UpdateCatalog and Cls_UpdateZTC.
    ''' </summary>
    Public Class Cls_UpdateFLH : Inherits ClsAcNew
        Private m_sFLH As String '分类号
        Private m_sFLName As String '分类号名称
        Private m_sDescription As String '描述，说明
        Public Property FLH() As String
            Get
                Return m_sFLH
            End Get
            Set(ByVal value As String)
                m_sFLH = value
            End Set
        End Property
        Public Property FLName() As String
            Get
                Return m_sFLName
            End Get
            Set(ByVal value As String)
                m_sFLName = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property
        Public Function UpdateFLH(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateFLH")
            With cmmdata.Parameters
                .Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
                .Add("@FLName", SqlDbType.VarChar).Value = m_sFLName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdateFLH, 1, 0)
        End Function
    End Class
#End Region
#Region "t_Geog表"
    ''' <summary>
    ''' Sends Geog, Zone and Description, all as text, to UpdateGeog.
    ''' </summary>
    Public Class Cls_UpdateGeog : Inherits ClsAcNew
        Private m_sGeog As String '编号
        Private m_sZone As String '区域名称
        Private m_sDescription As String '描述，说明
        Public Property Geog() As String
            Get
                Return m_sGeog
            End Get
            Set(ByVal value As String)
                m_sGeog = value
            End Set
        End Property
        Public Property Zone() As String
            Get
                Return m_sZone
            End Get
            Set(ByVal value As String)
                m_sZone = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property

        Public Function UpdateGeog(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateGeog")
            With cmmdata.Parameters
                ' The property is Geog, but it goes out as @GeogID, the same parameter name
                ' Cls_UpdateCatalog uses for its GeogID text.
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeog
                .Add("@Zone", SqlDbType.VarChar).Value = m_sZone
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdateGeog, 1, 0)

        End Function
    End Class
#End Region
#Region "t_QZH表"
    ''' <summary>
    ''' Sends QZH, QZName and Description, all as VarChar, to UpdateQZH. QZH is the same kind of
    ''' text value Cls_UpdateCatalog sends under that name.
    ''' </summary>
    Public Class Cls_UpdateQZH : Inherits ClsAcNew
        Private m_sQZH As String
        Private m_sQZName As String
        Private m_sDescription As String '描述，说明
        Public Property QZH() As String
            Get
                Return m_sQZH
            End Get
            Set(ByVal value As String)
                m_sQZH = value
            End Set
        End Property
        Public Property QZName() As String
            Get
                Return m_sQZName
            End Get
            Set(ByVal value As String)
                m_sQZName = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property
        Public Function UpdateQZH(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateQZH")
            With cmmdata.Parameters
                .Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
                .Add("@QZName", SqlDbType.VarChar).Value = m_sQZName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdateQZH, 1, 0)
        End Function
    End Class
#End Region
#Region "t_PaperState表"
    ''' <summary>
    ''' Sends a SmallInt Sequence with a state name and description to UpdatePaperState. Sequence
    ''' has no NULL marker, so 0 is sent when it is never set.
    ''' </summary>
    Public Class Cls_UpdatePaperState : Inherits ClsAcNec
        Private m_iSequence As Short '序号
        Private m_sState As String '状态名称
        Private m_sDescription As String '描述，说明
        Public Property Sequence() As Short
            Get
                Return m_iSequence
            End Get
            Set(ByVal value As Short)
                m_iSequence = value
            End Set
        End Property
        Public Property State() As String
            Get
                Return m_sState
            End Get
            Set(ByVal value As String)
                m_sState = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property
        Public Function UpdatePaperState(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdatePaperState")
            With cmmdata.Parameters
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
                .Add("@State", SqlDbType.VarChar).Value = m_sState
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdatePaperState, 1, 0)

        End Function
    End Class
#End Region
#Region "t_QuatatixSys表"
    ''' <summary>
    ''' Writes one InfoName and InfoValue pair through UpdateQuatatix_Sys.
    ''' </summary>
    Public Class Cls_UpdateQuatatix_Sys : Inherits ClsAcNew
        Private m_sInfoName As String
        Private m_sInfoValue As String
        Public Property InfoName() As String
            Get
                Return m_sInfoName
            End Get
            Set(ByVal value As String)
                m_sInfoName = value
            End Set
        End Property
        Public Property InfoValue() As String
            Get
                Return m_sInfoValue
            End Get
            Set(ByVal value As String)
                m_sInfoValue = value
            End Set
        End Property
        ''' <summary>
        ''' Both values travel only as text, so numeric settings must be formatted as strings by the
        ''' caller before InfoValue is set.
        ''' </summary>
        Public Function UpdateQuatatix_Sys(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateQuatatix_Sys")
            cmmdata.Parameters.Add("@InfoName", SqlDbType.VarChar).Value = m_sInfoName
            cmmdata.Parameters.Add("@InfoValue", SqlDbType.VarChar).Value = m_sInfoValue
            cmmEnd(UpdateQuatatix_Sys, 1, 0)
        End Function
    End Class
#End Region
#Region "t_Tier表"
    ''' <summary>
    ''' Sends Tier and Tier_Sequence to UpdateTier, each mapped to NULL when it is 0.
    ''' </summary>
    Public Class Cls_UpdateTier : Inherits ClsAcNec
        Private m_iTier As Short '类别值
        Private m_iTier_Sequence As Short
        Public Property Tier() As Short
            Get
                Return m_iTier
            End Get
            Set(ByVal value As Short)
                m_iTier = value
            End Set
        End Property
        Public Property Tier_Sequence() As Short
            Get
                Return m_iTier_Sequence
            End Get
            Set(ByVal value As Short)
                m_iTier_Sequence = value
            End Set
        End Property
        Public Function UpdateTier(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateTier")
            ' Here 0, the Short default, is the NULL marker, rather than -1 as in
            ' Cls_UpdateOtherField. Example: Tier 2 with Tier_Sequence unset sends 2 and NULL, and
            ' a real value of 0 cannot be sent for either.
            cmmdata.Parameters.Add("@Tier", SqlDbType.SmallInt).Value = IIf(m_iTier = 0, DBNull.Value, m_iTier)
            cmmdata.Parameters.Add("@Tier_Sequence", SqlDbType.SmallInt).Value = IIf(m_iTier_Sequence = 0, DBNull.Value, m_iTier_Sequence)
            cmmEnd(UpdateTier, 1, 0)
        End Function
    End Class
#End Region
#Region "t_ZTC表"
    ''' <summary>
    ''' Sends ZTCID, ZTC, Gfc, FLH and Description, all as VarChar, to UpdateZTC. Even the ID is
    ''' text here.
    ''' </summary>
    Public Class Cls_UpdateZTC : Inherits ClsAcNew
        Private m_sZTCID As String '编号
        Private m_sZTC As String '主题词
        Private m_sGfc As String '规范词
        Private m_sFLH As String '分类号
        Private m_sDescription As String '描述，说明
        Public Property ZTCID() As String
            Get
                Return m_sZTCID
            End Get
            Set(ByVal value As String)
                m_sZTCID = value
            End Set
        End Property
        Public Property ZTC() As String
            Get
                Return m_sZTC
            End Get
            Set(ByVal value As String)
                m_sZTC = value
            End Set
        End Property
        Public Property Gfc() As String
            Get
                Return m_sGfc
            End Get
            Set(ByVal value As String)
                m_sGfc = value
            End Set
        End Property
        Public Property FLH() As String
            Get
                Return m_sFLH
            End Get
            Set(ByVal value As String)
                m_sFLH = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property
        Public Function UpdateZTC(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateZTC")
            With cmmdata.Parameters
                .Add("@ZTCID", SqlDbType.VarChar).Value = m_sZTCID
                .Add("@ZTC", SqlDbType.VarChar).Value = m_sZTC
                .Add("@Gfc", SqlDbType.VarChar).Value = m_sGfc
                .Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(UpdateZTC, 1, 0)
        End Function
    End Class
#End Region
#End Region
#Region "Users表的内容"
    ''' <summary>
    ''' Sends Uid and ten other user values to UpdateUser and returns a DataTable.
    ''' </summary>
    Public Class Cls_UpdateUser : Inherits ClsAcNew
        Private m_iUid As Integer
        Private m_sName As String
        Private m_sCName As String
        Private m_sAddress As String
        Private m_sZip As String
        Private m_sTel As String
        Private m_sMailBox As String
        Private m_sEmail As String
        Private m_sUserPassword As String
        Private m_sDescription As String
        ''' <summary>
        ''' Pw is a Short sent as SmallInt. Cls_UpdateFindMj sends a Pw for a Uid too, through its
        ''' own routine.
        ''' </summary>
        Private m_iPw As Short
        Public Property Uid() As Integer
            Get
                Return m_iUid
            End Get
            Set(ByVal value As Integer)
                m_iUid = value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return m_sName
            End Get
            Set(ByVal value As String)
                m_sName = value
            End Set
        End Property
        Public Property CName() As String
            Get
                Return m_sCName
            End Get
            Set(ByVal value As String)
                m_sCName = value
            End Set
        End Property
        Public Property Address() As String
            Get
                Return m_sAddress
            End Get
            Set(ByVal value As String)
                m_sAddress = value
            End Set
        End Property
        Public Property Zip() As String
            Get
                Return m_sZip
            End Get
            Set(ByVal value As String)
                m_sZip = value
            End Set
        End Property
        Public Property Tel() As String
            Get
                Return m_sTel
            End Get
            Set(ByVal value As String)
                m_sTel = value
            End Set
        End Property
        Public Property MailBox() As String
            Get
                Return m_sMailBox
            End Get
            Set(ByVal value As String)
                m_sMailBox = value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return m_sEmail
            End Get
            Set(ByVal value As String)
                m_sEmail = value
            End Set
        End Property
        Public Property UserPassword() As String
            Get
                Return m_sUserPassword
            End Get
            Set(ByVal value As String)
                m_sUserPassword = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property
        Public Property Pw() As Short
            Get
                Return m_iPw
            End Get
            Set(ByVal value As Short)
                m_iPw = value
            End Set
        End Property
        Public Function UpdateUser(ByRef cnndata As SqlConnection) As DataTable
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
            ' This call gives cmmEnd 1 and 9 instead of the 1, 0 pair used by most classes here.
            cmmEnd(UpdateUser, 1, 9)
        End Function
    End Class
    ''' <summary>
    ''' Sends only the new value. No user ID or old value is passed, so the record UpdatePslwd
    ''' changes is not chosen by any field of this class.
    ''' </summary>
    Public Class Cls_UpdatePassword : Inherits ClsAcNew
        Private m_sNewPassword As String
        Public Property NewPassword() As String
            Get
                Return m_sNewPassword
            End Get
            Set(ByVal value As String)
                m_sNewPassword = value
            End Set
        End Property
        Public Function UpdatePassword(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdatePslwd")
            ' The routine is UpdatePslwd and its parameter is @NewPslwd. Both names must stay as
            ' spelled, even though the property is NewPassword.
            cmmdata.Parameters.Add("@NewPslwd", SqlDbType.VarChar).Value = m_sNewPassword
            cmmEnd(UpdatePassword, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends a Uid as Int and a Pw as SmallInt to UpdateFindMj, the same pair Cls_UpdateUser
    ''' includes among its fields.
    ''' </summary>
    Public Class Cls_UpdateFindMj : Inherits ClsAcNew
        Private m_iUid As Integer
        Private m_iPw As Short
        Public Property Uid() As Integer
            Get
                Return m_iUid
            End Get
            Set(ByVal value As Integer)
                m_iUid = value
            End Set
        End Property
        Public Property Pw() As Short
            Get
                Return m_iPw
            End Get
            Set(ByVal value As Short)
                m_iPw = value
            End Set
        End Property
        Public Function UpdateFindMj(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "UpdateFindMj")
            cmmdata.Parameters.Add("@Uid", SqlDbType.Int).Value = m_iUid
            cmmdata.Parameters.Add("@Pw", SqlDbType.SmallInt).Value = m_iPw
            cmmEnd(UpdateFindMj, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends two text values, Para1 and Para2, to updateusermq and returns a DataTable. Their
    ''' meaning is set by the routine, not by this class.
    ''' </summary>
    Public Class Cls_UpdateUserMQ : Inherits ClsAcNew
        Private m_sPara1 As String
        Private m_sPara2 As String
        Public Property Para1() As String
            Get
                Return m_sPara1
            End Get
            Set(ByVal value As String)
                m_sPara1 = value
            End Set
        End Property
        Public Property Para2() As String
            Get
                Return m_sPara2
            End Get
            Set(ByVal value As String)
                m_sPara2 = value
            End Set
        End Property
        Public Function UpdateUserMQ(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "updateusermq")
            cmmdata.Parameters.Add("@Para1", SqlDbType.VarChar).Value = m_sPara1
            cmmdata.Parameters.Add("@Para2", SqlDbType.VarChar).Value = m_sPara2
            cmmEnd(UpdateUserMQ, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Sends the same seventeen user fields as Cls_UpdateUserUseInfo to the same UpdateUserUseInfo
    ''' routine. It can first append Ver and UpdateUID to the shared ClsAcNew.m_sPassword, and it
    ''' stores BirthDay as text.
    ''' </summary>
    Public Class Cls_UpdateRegUserInfo : Inherits ClsAcNec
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
        Private m_sDescription As Object
        Private m_sXingBie As String
        ''' <summary>
        ''' BirthDay is kept as a string. The setter formats the Date with CStr and the getter
        ''' parses it back with CDate, both using the current culture's date format.
        ''' </summary>
        Private m_sBirthDay As String
        ''' <summary>
        ''' Neither Ver nor UpdateUID is sent as a parameter; UpdateRegUserInfo appends both to
        ''' ClsAcNew.m_sPassword instead.
        ''' </summary>
        Private m_sVer As String
        Private m_iUpdateUID As Integer
        Public Property UserName() As String
            Get
                Return m_sUserName
            End Get
            Set(ByVal value As String)
                m_sUserName = value
            End Set
        End Property
        Public Property UserCName() As String
            Get
                Return m_sUserCName
            End Get
            Set(ByVal value As String)
                m_sUserCName = value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return m_sEmail
            End Get
            Set(ByVal value As String)
                m_sEmail = value
            End Set
        End Property
        Public Property SFZ() As String
            Get
                Return m_sSFZ
            End Get
            Set(ByVal value As String)
                m_sSFZ = value
            End Set
        End Property
        Public Property BGDH() As String
            Get
                Return m_sBGDH
            End Get
            Set(ByVal value As String)
                m_sBGDH = value
            End Set
        End Property
        Public Property JTDH() As String
            Get
                Return m_sJTDH
            End Get
            Set(ByVal value As String)
                m_sJTDH = value
            End Set
        End Property
        Public Property YDDH() As String
            Get
                Return m_sYDDH
            End Get
            Set(ByVal value As String)
                m_sYDDH = value
            End Set
        End Property
        Public Property GZDW() As String
            Get
                Return m_sGZDW
            End Get
            Set(ByVal value As String)
                m_sGZDW = value
            End Set
        End Property
        Public Property DWDZ() As String
            Get
                Return m_sDWDZ
            End Get
            Set(ByVal value As String)
                m_sDWDZ = value
            End Set
        End Property
        Public Property DWYB() As String
            Get
                Return m_sDWYB
            End Get
            Set(ByVal value As String)
                m_sDWYB = value
            End Set
        End Property
        Public Property SZBM() As String
            Get
                Return m_sSZBM
            End Get
            Set(ByVal value As String)
                m_sSZBM = value
            End Set
        End Property
        Public Property DRZW() As String
            Get
                Return m_sDRZW
            End Get
            Set(ByVal value As String)
                m_sDRZW = value
            End Set
        End Property
        Public Property JTDZ() As String
            Get
                Return m_sJTDZ
            End Get
            Set(ByVal value As String)
                m_sJTDZ = value
            End Set
        End Property
        Public Property JTYB() As String
            Get
                Return m_sJTYB
            End Get
            Set(ByVal value As String)
                m_sJTYB = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return CStr(m_sDescription)
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property
        Public Property XingBie() As String
            Get
                Return m_sXingBie
            End Get
            Set(ByVal value As String)
                m_sXingBie = value
            End Set
        End Property
        Public Property BirthDay() As Date
            Get
                Return CDate(m_sBirthDay)
            End Get
            Set(ByVal value As Date)
                m_sBirthDay = CStr(value)
            End Set
        End Property
        Public Property Ver() As String
            Get
                Return m_sVer
            End Get
            Set(ByVal value As String)
                m_sVer = value
            End Set
        End Property
        Public Property UpdateUID() As Integer
            Get
                Return m_iUpdateUID
            End Get
            Set(ByVal value As Integer)
                m_iUpdateUID = value
            End Set
        End Property
        Public Function UpdateRegUserInfo(ByRef cnndata As SqlConnection) As DataTable
            ' Saved before either optional change, so the last line can restore it exactly.
            Dim sOldPassword As String = ClsAcNew.m_sPassword
            ' A Nothing string compares equal to "" in VB, so an unset Ver skips this step. When
            ' it runs, the base is Password, not the current m_sPassword: with Password "p" and
            ' Ver "2", the field becomes "p,###2".
            If m_sVer <> "" Then
                ClsAcNew.m_sPassword = Password & ",###" & m_sVer
            End If
            ' If Ver was applied, "p,###2" with UpdateUID 7 becomes "p,###2,###7". If Ver was
            ' skipped, the existing m_sPassword is extended when it is nonempty, and Password is
            ' used only when it is empty. UIDs of 0 or less are not appended.
            If m_iUpdateUID > 0 Then
                ClsAcNew.m_sPassword = IIf(ClsAcNew.m_sPassword.Length > 0, ClsAcNew.m_sPassword, Password) & ",###" & m_iUpdateUID
            End If
            ' The same routine Cls_UpdateUserUseInfo calls; the differences are the extended
            ' shared value, the text BirthDay and the numbers handed to cmmEnd.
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
                ' A String is assigned to a DateTime parameter here, so the text must be one the
                ' conversion to a date accepts. It holds the CStr form of whatever Date was last
                ' set.
                .Add("@BirthDay", SqlDbType.DateTime).Value = m_sBirthDay
            End With
            cmmEnd(UpdateRegUserInfo, 2, 17)
            ' As in Cls_UpdateMode, this restore runs only if cmmEnd returns normally.
            ClsAcNew.m_sPassword = sOldPassword
        End Function
    End Class
    ''' <summary>
    ''' The plain form of the user-info update: the same seventeen fields, with BirthDay held as a
    ''' Date, sent straight to UpdateUserUseInfo with no change to the shared m_sPassword.
    ''' </summary>
    Public Class Cls_UpdateUserUseInfo : Inherits ClsAcNec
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
        ''' A Date field starts at the type's minimum value, which lies before the earliest value
        ''' SQL Server's datetime accepts. BirthDay must therefore be set before UpdateUserUseInfo
        ''' runs.
        ''' </summary>
        Private m_dBirthDay As Date
        Public Property UserName() As String
            Get
                Return m_sUserName
            End Get
            Set(ByVal value As String)
                m_sUserName = value
            End Set
        End Property
        Public Property UserCName() As String
            Get
                Return m_sUserCName
            End Get
            Set(ByVal value As String)
                m_sUserCName = value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return m_sEmail
            End Get
            Set(ByVal value As String)
                m_sEmail = value
            End Set
        End Property
        Public Property SFZ() As String
            Get
                Return m_sSFZ
            End Get
            Set(ByVal value As String)
                m_sSFZ = value
            End Set
        End Property
        Public Property BGDH() As String
            Get
                Return m_sBGDH
            End Get
            Set(ByVal value As String)
                m_sBGDH = value
            End Set
        End Property
        Public Property JTDH() As String
            Get
                Return m_sJTDH
            End Get
            Set(ByVal value As String)
                m_sJTDH = value
            End Set
        End Property
        Public Property YDDH() As String
            Get
                Return m_sYDDH
            End Get
            Set(ByVal value As String)
                m_sYDDH = value
            End Set
        End Property
        Public Property GZDW() As String
            Get
                Return m_sGZDW
            End Get
            Set(ByVal value As String)
                m_sGZDW = value
            End Set
        End Property
        Public Property DWDZ() As String
            Get
                Return m_sDWDZ
            End Get
            Set(ByVal value As String)
                m_sDWDZ = value
            End Set
        End Property
        Public Property DWYB() As String
            Get
                Return m_sDWYB
            End Get
            Set(ByVal value As String)
                m_sDWYB = value
            End Set
        End Property
        Public Property SZBM() As String
            Get
                Return m_sSZBM
            End Get
            Set(ByVal value As String)
                m_sSZBM = value
            End Set
        End Property
        Public Property DRZW() As String
            Get
                Return m_sDRZW
            End Get
            Set(ByVal value As String)
                m_sDRZW = value
            End Set
        End Property
        Public Property JTDZ() As String
            Get
                Return m_sJTDZ
            End Get
            Set(ByVal value As String)
                m_sJTDZ = value
            End Set
        End Property
        Public Property JTYB() As String
            Get
                Return m_sJTYB
            End Get
            Set(ByVal value As String)
                m_sJTYB = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal value As String)
                m_sDescription = value
            End Set
        End Property
        Public Property XingBie() As String
            Get
                Return m_sXingBie
            End Get
            Set(ByVal value As String)
                m_sXingBie = value
            End Set
        End Property
        Public Property BirthDay() As Date
            Get
                Return m_dBirthDay
            End Get
            Set(ByVal value As Date)
                m_dBirthDay = value
            End Set
        End Property
        Public Function UpdateUserUseInfo(ByRef cnndata As SqlConnection) As DataTable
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
            ' Uses the 1, 0 pair with cmmEnd, while Cls_UpdateRegUserInfo passes 2 and 17 for the
            ' same routine.
            cmmEnd(UpdateUserUseInfo, 1, 0)
        End Function
    End Class
#End Region
End Module
