' Wraps a set of database operations as one class each: borrowing, logs, database entries,
' category nodes, files, stock movements, groups, mail routing and delegation, trace steps, users,
' rights, searches, duplicate checks, attaching and report totals. In most classes the caller sets
' input values through properties backed by private fields, then calls the one public method with
' an open SqlConnection. That method calls the inherited cmmStar with the connection and a name,
' adds one typed parameter for each value it sends to the inherited cmmdata.Parameters, and ends
' by handing its own return variable to the inherited cmmEnd along with numeric arguments. Several
' methods turn a sentinel value (0, -1, a negative number or Date.MinValue) into DBNull, and two
' search classes share one protected helper that adds an extra parameter only for one of the two
' names.
Imports System.Data.SqlClient

''' <summary>
''' 公文交换模块类
''' </summary>
''' <remarks></remarks>
Public Module ClTo_A
    ''' <summary>
    ''' Holds one borrowing record for a document: its sequence number, the borrowing mode, the
    ''' borrower, the borrowing unit, the time, the approver and a summary. AddBorrow sends all
    ''' seven values as VarChar parameters and has no NULL fallback for any of them, so a field
    ''' never set is bound as its default, Nothing for the strings and 0 for Sequence.
    ''' </summary>
    Public Class Cls_AddBorrow
        Inherits ClToMod.ClsAcNec

        ''' <summary>
        ''' Sequence is a Short, so it holds -32768 to 32767, but AddBorrow binds it as VarChar, so
        ''' the number travels as its decimal text; a sequence of 12 is sent as "12".
        ''' </summary>
        Private m_iSequence As Short
        Private m_sMode As String
        Private m_sBorrower As String
        Private m_sAddress As String
        Private m_dBo_Time As String
        Private m_sRatifier As String
        Private m_sDescription As String

        '文档序号
        Public Property Sequence() As Short
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        '借阅方式
        Public Property Mode() As String
            Get
                Mode = m_sMode
            End Get
            Set(ByVal Value As String)
                m_sMode = Value
            End Set
        End Property
        '借阅人
        Public Property Borrower() As String
            Get
                Borrower = m_sBorrower
            End Get
            Set(ByVal Value As String)
                m_sBorrower = Value
            End Set
        End Property
        '借阅单位
        Public Property Address() As String
            Get
                Address = m_sAddress
            End Get
            Set(ByVal Value As String)
                m_sAddress = Value
            End Set
        End Property

        '借时间
        Public Property Bo_Time() As String
            Get
                Bo_Time = m_dBo_Time
            End Get
            Set(ByVal Value As String)
                m_dBo_Time = Value
            End Set
        End Property
        '批准人
        Public Property Ratifier() As String
            Get
                Ratifier = m_sRatifier
            End Get
            Set(ByVal Value As String)
                m_sRatifier = Value
            End Set
        End Property

        '摘要
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        '增加文档借阅记录
        Public Function AddBorrow(ByRef cnndata As SqlConnection) As DataTable
            ' The seven parameters are added in a different order from the fields, Bo_Time third;
            ' all are VarChar regardless of the field's .NET type. The sequence in this method, as
            ' in the others, is cmmStar, then the adds on cmmdata, then cmmEnd.
            cmmStar(cnndata, "AddBorrow")
            With cmmdata.Parameters
                .Add("@Sequence", SqlDbType.VarChar).Value = m_iSequence
                .Add("@Mode", SqlDbType.VarChar).Value = m_sMode
                .Add("@Bo_Time", SqlDbType.VarChar).Value = m_dBo_Time
                .Add("@Borrower", SqlDbType.VarChar).Value = m_sBorrower
                .Add("@Address", SqlDbType.VarChar).Value = m_sAddress
                .Add("@Ratifier", SqlDbType.VarChar).Value = m_sRatifier
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' AddBorrow here is the function's own return variable, not a recursive call: inside a
            ' function body VB reads the bare function name as that variable, so cmmEnd receives
            ' the slot that holds the DataTable. Nothing else in the method assigns it.
            cmmEnd(AddBorrow, 4, 6, 999)
        End Function


    End Class

    '曾加日志
    Public Class Cls_AddDayBook
        Inherits ClToMod.ClsAcNec

        ''' <summary>
        ''' Holds one log entry: when and what was done, by whom and from where, a description, the
        ''' batch and document numbers, a numeric routing target, an SMS flag with a phone number, a
        ''' subject and an optional mail ID. AddDayBook sends all twelve values; MailID is the only
        ''' one with a NULL fallback.
        ''' </summary>
        Private m_dTime As String
        Private m_sProcess As String
        Private m_sAuthor As String
        Private m_sAddress As String
        Private m_sDescription As String
        ''' <summary>
        ''' Batch is a String in this class (it is a Short in Cls_AddFileTemp and Cls_AddMailTo), so
        ''' AddDayBook sends whatever text was set, as VarChar.
        ''' </summary>
        Private m_iBatch As String
        Private m_iSequence As Short
        ''' <summary>
        ''' SendTo goes out as an Int with no sentinel, so a log entry that never sets it sends 0.
        ''' </summary>
        Private m_iSendTo As Integer
        ''' <summary>
        ''' SMS is a Short bound as SmallInt, so any value from -32768 to 32767 is passed through;
        ''' this class does not restrict it to 0 and 1.
        ''' </summary>
        Private m_iSMS As Short
        Private m_sMphone As String
        Private m_sSubject As String
        ''' <summary>
        ''' Starts at -1, the value AddDayBook turns into DBNull, so an entry that never sets MailID
        ''' sends NULL. Setting MailID back to -1 also gives NULL; any other value, 0 included, is
        ''' sent as a BigInt.
        ''' </summary>
        Private m_iMailID As Long = -1

        '操作时间
        Public Property Time() As String
            Get
                Time = m_dTime
            End Get
            Set(ByVal Value As String)
                m_dTime = Value
            End Set
        End Property
        '操作
        Public Property Process() As String
            Get
                Process = m_sProcess
            End Get
            Set(ByVal Value As String)
                m_sProcess = Value
            End Set
        End Property
        '操作人姓名
        Public Property Author() As String
            Get
                Author = m_sAuthor
            End Get
            Set(ByVal Value As String)
                m_sAuthor = Value
            End Set
        End Property
        '操作地址
        Public Property Address() As String
            Get
                Address = m_sAddress
            End Get
            Set(ByVal Value As String)
                m_sAddress = Value
            End Set
        End Property
        '描述评论
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        '序号
        Public Property Batch() As String
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal Value As String)
                m_iBatch = Value
            End Set
        End Property
        '文档序号
        Public Property Sequence() As Short
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        '送交领导栏目数字ID，栏目ID+CategoryDepth*1000
        Public Property SendTo() As Integer
            Get
                SendTo = m_iSendTo
            End Get
            Set(ByVal Value As Integer)
                m_iSendTo = Value
            End Set
        End Property
        '是否发送SMS短信
        Public Property SMS() As Short
            Get
                SMS = m_iSMS
            End Get
            Set(ByVal Value As Short)
                m_iSMS = Value
            End Set
        End Property
        '操作人手机号码
        Public Property Mphone() As String
            Get
                Mphone = m_sMphone
            End Get
            Set(ByVal Value As String)
                m_sMphone = Value
            End Set
        End Property
        '邮件主题或公文标题
        Public Property Subject() As String
            Get
                Subject = m_sSubject
            End Get
            Set(ByVal Value As String)
                m_sSubject = Value
            End Set
        End Property
        '邮件ID
        Public Property MailID() As Long
            Get
                MailID = m_iMailID
            End Get
            Set(ByVal Value As Long)
                m_iMailID = Value
            End Set
        End Property
        '增加日志
        Public Function AddDayBook(ByRef cnndata As SqlConnection) As DataTable
            ' Binds the twelve log values in field order: Time and Sequence as VarChar text,
            ' SendTo as Int, SMS as SmallInt and MailID as BigInt or NULL. Numeric fields other
            ' than MailID start at 0, so an unset one is sent as 0 rather than NULL.
            cmmStar(cnndata, "adddaybook")
            With cmmdata.Parameters
                .Add("@Time", SqlDbType.VarChar).Value = m_dTime
                .Add("@Process", SqlDbType.VarChar).Value = m_sProcess
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
                .Add("@Address", SqlDbType.VarChar).Value = m_sAddress
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@Batch", SqlDbType.VarChar).Value = m_iBatch
                .Add("@Sequence", SqlDbType.VarChar).Value = m_iSequence
                .Add("@SendTo", SqlDbType.Int).Value = m_iSendTo
                .Add("@SMS", SqlDbType.SmallInt).Value = m_iSMS
                .Add("@Mphone", SqlDbType.VarChar).Value = m_sMphone
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                ' IIf returns Object, which lets DBNull.Value and the Long share one expression.
                ' Example: MailID left at -1 sends NULL; MailID = 57 sends 57. IIf evaluates both
                ' arms, which changes nothing here since neither arm has side effects.
                .Add("@MailID", SqlDbType.BigInt).Value = IIf(m_iMailID = -1, DBNull.Value, m_iMailID)

            End With
            ' As in AddBorrow, the bare name AddDayBook is the DataTable return variable passed to
            ' cmmEnd; the caller receives only what cmmEnd leaves there.
            cmmEnd(AddDayBook, 1, 4, 999)
        End Function


    End Class

    '增加数据库名称
    Public Class Cls_AddDbname
        Inherits ClToMod.ClsAcNew

        ''' <summary>
        ''' Holds one database registration: the database name, the server name, a description and a
        ''' Short status. This class inherits ClsAcNew instead of ClsAcNec, and its method returns
        ''' an Integer instead of a DataTable.
        ''' </summary>
        Private m_sDatabaseName As String
        Private m_sServerName As String
        Private m_sDescription As String
        Private m_iStatus As Short

        '名称
        Public Property DatabaseName() As String
            Get
                DatabaseName = m_sDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sDatabaseName = Value
            End Set
        End Property
        '名称
        Public Property ServerName() As String
            Get
                ServerName = m_sServerName
            End Get
            Set(ByVal Value As String)
                m_sServerName = Value
            End Set
        End Property

        '状态
        Public Property Status() As Short
            Get
                Status = m_iStatus
            End Get
            Set(ByVal Value As Short)
                m_iStatus = Value
            End Set
        End Property

        '中文名称
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        ''' <summary>
        ''' Sends the four values in field order except that Description comes before Status.
        ''' Status, a Short, is bound as VarChar, so a status of 1 travels as the text "1". The
        ''' Integer result is whatever cmmEnd writes into AddDbname; this call passes two numeric
        ''' arguments rather than three.
        ''' </summary>
        Public Function AddDbname(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "AddDbname")
            With cmmdata.Parameters
                .Add("@DatabaseName", SqlDbType.VarChar).Value = m_sDatabaseName
                .Add("@ServerName", SqlDbType.VarChar).Value = m_sServerName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@Status", SqlDbType.VarChar).Value = m_iStatus
            End With
            cmmEnd(AddDbname, 2, 2)
        End Function
    End Class

    '增加类别树节点
    Public Class Cls_AddCategory
        Inherits ClToMod.ClsAcNew

        ''' <summary>
        ''' Holds every value for one category-tree node: an operation string, flags, template and
        ''' recycle-bin names, archive identifiers, tier and tier order, retention, kind, state, a
        ''' link string and an optional target ToID. AddCategory sends all 26 fields; ToID is the
        ''' only one with a NULL fallback.
        ''' </summary>
        Private m_sOperation As String
        '是否会签   0 不是，非0 是
        Private m_iIstpls As Short
        Private m_sCategorysuffix As String
        '是否回收
        Private m_iIsrecycle As Short
        Private m_iToID As Long
        ''' <summary>
        ''' Mode is bound as SmallInt; the property's comment names 1 and 0 as its choices, but no
        ''' value is rejected or mapped here, so any Short reaches the database.
        ''' </summary>
        Private m_iMode As Short
        Private m_sQZH As String
        Private m_sArchiveNo As String
        ''' <summary>
        ''' MjID is a Short bound as SmallInt with no NULL fallback, so an unset node sends
        ''' classification 0.
        ''' </summary>
        Private m_iMjID As Short
        Private m_sCategoryName As String
        Private m_sAuthor As String
        Private m_sGeogID As String
        Private m_sCategoryTag As String
        Private m_iTier As Short
        ''' <summary>
        ''' Tier_Sequence is a Short in this class, giving at most 32767 positions, whereas
        ''' Cls_AddFile keeps the property of the same name as an Integer bound as Int.
        ''' </summary>
        Private m_iTier_Sequence As Short
        Private m_sTplsname As String
        Private m_sOtherFieldTplsName As String
        Private m_sFileTplsName As String
        Private m_sCategoryTplsName As String
        Private m_sRptTplsName As String
        Private m_sRecycleBinName As String
        Private m_sDescription As String
        Private m_iBGQX As Short
        Private m_iKind As Short
        Private m_sRela As String
        Private m_iState As Short

        Public Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
            End Set
        End Property

        Public Property RptTplsName() As String
            Get
                RptTplsName = m_sRptTplsName
            End Get
            Set(ByVal Value As String)
                m_sRptTplsName = Value
            End Set
        End Property

        '摘要
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property

        '保存期限
        Public Property BGQX() As Short
            Get
                BGQX = m_iBGQX
            End Get
            Set(ByVal Value As Short)
                m_iBGQX = Value
            End Set
        End Property

        'EM kind
        Public Property Kind() As Short
            Get
                Kind = m_iKind
            End Get
            Set(ByVal Value As Short)
                m_iKind = Value
            End Set
        End Property

        '状态
        Public Property State() As Short
            Get
                State = m_iState
            End Get
            Set(ByVal Value As Short)
                m_iState = Value
            End Set
        End Property

        '20 是否会签   0 不是，非0 是
        Public Property Istpls() As Short
            Get
                Istpls = m_iIstpls
            End Get
            Set(ByVal Value As Short)
                m_iIstpls = Value
            End Set
        End Property

        '是否回收
        Public Property IsRecycle() As Short
            Get
                IsRecycle = m_iIsrecycle
            End Get
            Set(ByVal Value As Short)
                m_iIsrecycle = Value
            End Set
        End Property

        '14
        Public Property CategorySuffix() As String
            Get
                CategorySuffix = m_sCategorysuffix
            End Get
            Set(ByVal Value As String)
                m_sCategorysuffix = Value
            End Set
        End Property


        '该节点下的文件目录的同级的顺序排列 11
        Public Property ToID() As Long
            Get
                ToID = m_iToID
            End Get
            Set(ByVal Value As Long)
                m_iToID = Value
            End Set
        End Property

        '23 存储格式 （1:Tables(FulltxtT1 OtherField Fonds ) 或 0:files)
        Public Property Mode() As Short
            Get
                Mode = m_iMode
            End Get
            Set(ByVal Value As Short)
                m_iMode = Value
            End Set
        End Property

        '21 全宗号
        Public Property QZH() As String
            Get
                QZH = m_sQZH
            End Get
            Set(ByVal Value As String)
                m_sQZH = Value
            End Set
        End Property


        '15 档号
        Public Property ArchiveNO() As String
            Get
                ArchiveNO = m_sArchiveNo
            End Get
            Set(ByVal Value As String)
                m_sArchiveNo = Value
            End Set
        End Property


        '2 密级ID
        Public Property MjID() As Short
            Get
                MjID = m_iMjID
            End Get
            Set(ByVal Value As Short)
                m_iMjID = Value
            End Set
        End Property


        '3
        Public Property CategoryName() As String
            Get
                CategoryName = m_sCategoryName
            End Get
            Set(ByVal Value As String)
                m_sCategoryName = Value
            End Set
        End Property


        '14
        Public Property Author() As String
            Get
                Author = m_sAuthor
            End Get
            Set(ByVal Value As String)
                m_sAuthor = Value
            End Set
        End Property


        '17
        Public Property GeogID() As String
            Get
                GeogID = m_sGeogID
            End Get
            Set(ByVal Value As String)
                m_sGeogID = Value
            End Set
        End Property

        '18 分类号
        Public Property Tier() As Short
            Get
                Tier = m_iTier
            End Get
            Set(ByVal Value As Short)
                m_iTier = Value
            End Set
        End Property


        '1
        Public Property TplsName() As String
            Get
                TplsName = m_sTplsname
            End Get
            Set(ByVal Value As String)
                m_sTplsname = Value
            End Set
        End Property

        '5
        Public Property OtherfieldTplsname() As String
            Get
                OtherfieldTplsname = m_sOtherFieldTplsName
            End Get
            Set(ByVal Value As String)
                m_sOtherFieldTplsName = Value
            End Set
        End Property


        '6
        Public Property FileTplsname() As String
            Get
                FileTplsname = m_sFileTplsName
            End Get
            Set(ByVal Value As String)
                m_sFileTplsName = Value
            End Set
        End Property


        '7
        Public Property CategoryTplsname() As String
            Get
                CategoryTplsname = m_sCategoryTplsName
            End Get
            Set(ByVal Value As String)
                m_sCategoryTplsName = Value
            End Set
        End Property


        '8
        Public Property RecycleBinName() As String
            Get
                RecycleBinName = m_sRecycleBinName
            End Get
            Set(ByVal Value As String)
                m_sRecycleBinName = Value
            End Set
        End Property

        '节点顺序
        Public Property Tier_Sequence() As Short
            Get
                Tier_Sequence = m_iTier_Sequence
            End Get
            Set(ByVal Value As Short)
                m_iTier_Sequence = Value
            End Set
        End Property

        '关键字链接
        Public Property CategoryTag() As String
            Get
                CategoryTag = m_sCategoryTag
            End Get
            Set(ByVal Value As String)
                m_sCategoryTag = Value
            End Set
        End Property

        '关联数字档案
        Public Property Rela() As String
            Get
                Rela = m_sRela
            End Get
            Set(ByVal Value As String)
                m_sRela = Value
            End Set
        End Property

        ''' <summary>
        ''' Binds all 26 node values. The Short fields go as SmallInt and the strings, template
        ''' names included, go as VarChar without trimming or checks; ToID is the only value that
        ''' can become NULL.
        ''' </summary>
        Public Function AddCategory(ByRef cnndata As SqlConnection) As DataTable

            cmmStar(cnndata, "addcategory")

            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@Istpls", SqlDbType.SmallInt).Value = m_iIstpls
                .Add("@Isrecycle", SqlDbType.SmallInt).Value = m_iIsrecycle
                .Add("@Categorysuffix", SqlDbType.VarChar).Value = m_sCategorysuffix
                .Add("@Mode", SqlDbType.SmallInt).Value = m_iMode
                .Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
                .Add("@ArchiveNo", SqlDbType.VarChar).Value = m_sArchiveNo
                .Add("@MjID", SqlDbType.SmallInt).Value = m_iMjID
                .Add("@CategoryName", SqlDbType.VarChar).Value = m_sCategoryName
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
                .Add("@CategoryTag", SqlDbType.VarChar).Value = m_sCategoryTag
                .Add("@Tier", SqlDbType.SmallInt).Value = m_iTier
                .Add("@Tier_Sequence", SqlDbType.SmallInt).Value = m_iTier_Sequence
                .Add("@BGQX", SqlDbType.SmallInt).Value = m_iBGQX
                .Add("@Kind", SqlDbType.SmallInt).Value = m_iKind
                .Add("@Rela", SqlDbType.VarChar).Value = m_sRela

                .Add("@State", SqlDbType.SmallInt).Value = m_iState
                ' Example: a node whose ToID was never set sends NULL; ToID = 1204 sends 1204 as
                ' BigInt. Like every IIf here, both arms are evaluated, which has no effect beyond
                ' the choice.
                .Add("@ToID", SqlDbType.BigInt).Value = IIf(m_iToID = 0, DBNull.Value, m_iToID)
                .Add("@Tplsname", SqlDbType.VarChar).Value = m_sTplsname
                .Add("@OtherFieldTplsName", SqlDbType.VarChar).Value = m_sOtherFieldTplsName
                .Add("@FileTplsName", SqlDbType.VarChar).Value = m_sFileTplsName
                .Add("@CategoryTplsName", SqlDbType.VarChar).Value = m_sCategoryTplsName
                .Add("@RptTplsName", SqlDbType.VarChar).Value = m_sRptTplsName
                .Add("@RecycleBinName", SqlDbType.VarChar).Value = m_sRecycleBinName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
            End With

            ' cmmEnd gets the return variable AddCategory with 18 and 25; the DataTable the caller
            ' receives is whatever cmmEnd leaves there.
            cmmEnd(AddCategory, 18, 25)
        End Function

    End Class



    ''' <summary>
    ''' Holds metadata for one file being added under a folder: title, suffix, keywords, size, date
    ''' text, author, classification, urgency, quantity and pages, place code, storage mode, archive
    ''' numbers, subject words, class number, summary, tier and tier order, retention, kind, link
    ''' and state. AddFile sends all 25 fields; Pages alone has a NULL fallback.
    ''' </summary>
    Public Class Cls_AddFile
        Inherits ClToMod.ClsAcNew

        Private m_sOperation As String
        ''' <summary>
        ''' ToFolderID is a Long bound as BigInt and, unlike ToID in Cls_AddCategory, has no NULL
        ''' mapping, so a file whose folder was never set is sent with 0.
        ''' </summary>
        Private m_iToFolderID As Long
        Private m_sSubject As String
        Private m_sSuffix As String
        Private m_sTag As String
        ''' <summary>
        ''' Size is an Integer bound as Int, so sizes up to 2147483647 fit; Cls_AddFileTemp keeps
        ''' its size as a Long.
        ''' </summary>
        Private m_iSize As Integer
        Private m_dFileDate As String
        Private m_sAuthor As String
        '文件密级
        Private m_iMjID As Short
        '紧急程度
        Private m_sEmergency As String
        Private m_iQuantity As Short
        ''' <summary>
        ''' Pages of 0, the default, is sent as NULL; a page count reaches the database only when it
        ''' is non-zero.
        ''' </summary>
        Private m_iPages As Short
        Private m_sGeogID As String
        Private m_iMode As Short
        '全宗号
        Private m_sQZH As String
        '档号
        Private m_sArchiveNo As String
        '主题词
        Private m_sZTC As String
        '分类号
        Private m_sFLH As String
        ' 摘要
        Private m_sDescription As String

        Private m_iTier As Short
        ''' <summary>
        ''' Tier_Sequence is an Integer here and bound as Int, wider than the SmallInt used for the
        ''' same name in Cls_AddCategory.
        ''' </summary>
        Private m_iTier_Sequence As Integer
        Private m_iBGQX As Short
        Private m_iKind As Short
        Private m_sRela As String
        Private m_iState As Short

        Public Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
            End Set
        End Property
        ' 保管期限
        Public Property BGQX() As Short
            Get
                BGQX = m_iBGQX
            End Get
            Set(ByVal Value As Short)
                m_iBGQX = Value
            End Set
        End Property
        'em Kind
        Public Property Kind() As Short
            Get
                Kind = m_iKind
            End Get
            Set(ByVal Value As Short)
                m_iKind = Value
            End Set
        End Property
        ' 状态
        Public Property State() As Short
            Get
                State = m_iState
            End Get
            Set(ByVal Value As Short)
                m_iState = Value
            End Set
        End Property
        Public Property ToFolderID() As Long
            Get
                ToFolderID = m_iToFolderID
            End Get
            Set(ByVal Value As Long)
                m_iToFolderID = Value
            End Set
        End Property

        '20 文件标题
        Public Property Subject() As String
            Get
                Subject = m_sSubject
            End Get
            Set(ByVal Value As String)
                m_sSubject = Value
            End Set
        End Property

        '文件后缀
        Public Property Suffix() As String
            Get
                Suffix = m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property

        '文件关键字
        Public Property Tag() As String
            Get
                Tag = m_sTag
            End Get
            Set(ByVal Value As String)
                m_sTag = Value
            End Set
        End Property

        '文件大小
        Public Property Size() As Integer
            Get
                Size = m_iSize
            End Get
            Set(ByVal Value As Integer)
                m_iSize = Value
            End Set
        End Property
        '日期
        Public Property FileDate() As String
            Get
                FileDate = m_dFileDate
            End Get
            Set(ByVal Value As String)
                m_dFileDate = Value
            End Set
        End Property
        '作者
        Public Property Author() As String
            Get
                Author = m_sAuthor
            End Get
            Set(ByVal Value As String)
                m_sAuthor = Value
            End Set
        End Property
        '密级
        Public Property MjID() As Short
            Get
                MjID = m_iMjID
            End Get
            Set(ByVal Value As Short)
                m_iMjID = Value
            End Set
        End Property

        '紧急程度
        Public Property Emergency() As String
            Get
                Emergency = m_sEmergency
            End Get
            Set(ByVal Value As String)
                m_sEmergency = Value
            End Set
        End Property

        Public Property Quantity() As Short
            Get
                Quantity = m_iQuantity
            End Get
            Set(ByVal Value As Short)
                m_iQuantity = Value
            End Set
        End Property

        Public Property Pages() As Short
            Get
                Pages = m_iPages
            End Get
            Set(ByVal Value As Short)
                m_iPages = Value
            End Set
        End Property

        Public Property GeogID() As String
            Get
                GeogID = m_sGeogID
            End Get
            Set(ByVal Value As String)
                m_sGeogID = Value
            End Set
        End Property

        Public Property Mode() As Short
            Get
                Mode = m_iMode
            End Get
            Set(ByVal Value As Short)
                m_iMode = Value
            End Set
        End Property

        Public Property QZH() As String
            Get
                QZH = m_sQZH
            End Get
            Set(ByVal Value As String)
                m_sQZH = Value
            End Set
        End Property
        Public Property ArchiveNO() As String
            Get
                ArchiveNO = m_sArchiveNo
            End Get
            Set(ByVal Value As String)
                m_sArchiveNo = Value
            End Set
        End Property

        Public Property ZTC() As String
            Get
                ZTC = m_sZTC
            End Get
            Set(ByVal Value As String)
                m_sZTC = Value
            End Set
        End Property

        Public Property FLH() As String
            Get
                FLH = m_sFLH
            End Get
            Set(ByVal Value As String)
                m_sFLH = Value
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

        '类型 0：否，>0 是
        Public Property Tier() As Short
            Get
                Tier = m_iTier
            End Get
            Set(ByVal Value As Short)
                m_iTier = Value
            End Set
        End Property

        ' 节点顺序
        Public Property Tier_Sequence() As Integer
            Get
                Tier_Sequence = m_iTier_Sequence
            End Get
            Set(ByVal Value As Integer)
                m_iTier_Sequence = Value
            End Set
        End Property

        Public Property Rela() As String
            Get
                Rela = m_sRela
            End Get
            Set(ByVal Value As String)
                m_sRela = Value
            End Set
        End Property
        ''' <summary>
        ''' Binds the 25 file values: counts, codes and flags as SmallInt, Size and Tier_Sequence as
        ''' Int, ToFolderID as BigInt, and all text, FileDate included, as VarChar. The first
        ''' sixteen follow the field groups of the class; Pages and the remaining strings are added
        ''' after them.
        ''' </summary>
        Public Function AddFile(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "addfile")
            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@ToFolderID", SqlDbType.BigInt).Value = m_iToFolderID
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Size", SqlDbType.Int).Value = m_iSize
                .Add("@FileDate", SqlDbType.VarChar).Value = m_dFileDate
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
                .Add("@MjID", SqlDbType.SmallInt).Value = m_iMjID
                .Add("@Quantity", SqlDbType.SmallInt).Value = m_iQuantity
                .Add("@Mode", SqlDbType.SmallInt).Value = m_iMode
                .Add("@Tier", SqlDbType.SmallInt).Value = m_iTier
                .Add("@Tier_Sequence", SqlDbType.Int).Value = m_iTier_Sequence
                .Add("@BGQX", SqlDbType.SmallInt).Value = m_iBGQX
                .Add("@Kind", SqlDbType.SmallInt).Value = m_iKind
                .Add("@Rela", SqlDbType.VarChar).Value = m_sRela
                .Add("@State", SqlDbType.SmallInt).Value = m_iState

                ' Example: Pages = 0 sends NULL, Pages = 12 sends 12. Quantity, bound two lines
                ' earlier, has no such mapping, so an unset quantity is sent as 0.
                .Add("@Pages", SqlDbType.SmallInt).Value = IIf(m_iPages = 0, DBNull.Value, m_iPages)
                .Add("@Tag", SqlDbType.VarChar).Value = m_sTag
                .Add("@Emergency", SqlDbType.VarChar).Value = m_sEmergency
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
                .Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
                .Add("@ArchiveNo", SqlDbType.VarChar).Value = m_sArchiveNo
                .Add("@ZTC", SqlDbType.VarChar).Value = m_sZTC
                .Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription


            End With

            ' The DataTable returned is only what cmmEnd places in the return variable AddFile,
            ' called here with 17 and 24.
            cmmEnd(AddFile, 17, 24)
        End Function


    End Class

    ''' <summary>
    ''' 增加231扩展文档(Sloa有直接文档우！)
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Cls_AddFile_Ext
        Inherits ClToMod.ClsAcNec

        ''' <summary>
        ''' Holds a small extended-file record with a title, a suffix, a size and date text;
        ''' AddFile_Ext sends these four values and returns a DataTable.
        ''' </summary>
        Private m_sSubject As String
        Private m_sSuffix As String
        ''' <summary>
        ''' The field is a Double while the Size property is an Integer: the setter widens each
        ''' Integer into the Double and the getter narrows it back, which is exact for any value
        ''' that arrived through the property.
        ''' </summary>
        Private m_iSize As Double
        Private m_dFileDate As String

        '文件标题
        Public Property Subject() As String
            Get
                Subject = m_sSubject
            End Get
            Set(ByVal Value As String)
                m_sSubject = Value
            End Set
        End Property
        '文件后缀
        Public Property Suffix() As String
            Get
                Suffix = m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property
        '日期
        Public Property FileDate() As String
            Get
                FileDate = m_dFileDate
            End Get
            Set(ByVal Value As String)
                m_dFileDate = Value
            End Set
        End Property
        '文件大小
        Public Property Size() As Integer
            Get
                Size = m_iSize
            End Get
            Set(ByVal Value As Integer)
                m_iSize = Value
            End Set
        End Property
        ''' <summary>
        ''' Sends Size first as an Int, so the Double field is converted for that parameter; since
        ''' only Integers reach the field through Size, no fraction is lost. Subject, Suffix and the
        ''' FileDate text follow as VarChar.
        ''' </summary>
        Public Function AddFile_Ext(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "AddFile_Ext")
            With cmmdata.Parameters
                .Add("@Size", SqlDbType.Int).Value = m_iSize
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@FileDate", SqlDbType.VarChar).Value = m_dFileDate
            End With
            ' The return variable AddFile_Ext goes to cmmEnd with 1, 3 and 999; nothing else in
            ' the method assigns it.
            cmmEnd(AddFile_Ext, 1, 3, 999)
        End Function

    End Class

    ''' <summary>
    ''' 增加文件到临时表中
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Cls_AddFileTemp
        Inherits ClToMod.ClsAcNew

        ''' <summary>
        ''' Holds one attachment row for a temporary table: a numeric ID, the size, the suffix, a
        ''' batch number and a temporary file name. AddFileTemp binds all five with no NULL fallback
        ''' and returns an Integer.
        ''' </summary>
        Private m_iID As Long
        ''' <summary>
        ''' Size is a Long bound as BigInt, so sizes beyond the Integer range fit, unlike the
        ''' Integer Size used in Cls_AddFile and Cls_AddMail_Attach.
        ''' </summary>
        Private m_iSize As Long
        Private m_sSuffix As String
        ''' <summary>
        ''' Batch is a Short here and bound as SmallInt, while Cls_AddDayBook keeps its Batch as a
        ''' String.
        ''' </summary>
        Private m_iBatch As Short
        Private m_sTemp As String

        Public Property ID() As Long
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Long)
                m_iID = Value
            End Set
        End Property
        '文件大小
        Public Property Size() As Long
            Get
                Size = m_iSize
            End Get
            Set(ByVal Value As Long)
                m_iSize = Value
            End Set
        End Property
        '文件后缀
        Public Property Suffix() As String
            Get
                Suffix = m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property
        '序列号
        Public Property Batch() As Short
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property
        '临时缩放文件名称
        Public Property Temp() As String
            Get
                Temp = m_sTemp
            End Get
            Set(ByVal Value As String)
                m_sTemp = Value
            End Set
        End Property


        '增加退稿文件的附件到临时数据表
        Public Function AddFileTemp(ByRef cnndata As SqlConnection) As Integer
            ' Binds ID and Size as BigInt, Batch as SmallInt and Suffix and Temp as VarChar; an
            ' unset ID is sent as 0 because no sentinel is checked. cmmEnd receives the return
            ' variable AddFileTemp with 1 and 0.
            cmmStar(cnndata, "AddFileTemp")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.BigInt).Value = m_iID
                .Add("@Size", SqlDbType.BigInt).Value = m_iSize
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Temp", SqlDbType.VarChar).Value = m_sTemp
            End With
            cmmEnd(AddFileTemp, 1, 0)
        End Function

    End Class
    '增加入库
    Public Class Cls_AddGoodsIn
        Inherits ClToMod.ClsAcNec

        ''' <summary>
        ''' Holds one stock-in entry: the number of archive items, the date text, the officer
        ''' handling it and a summary. AddGoodsIn sends these four values and returns an Integer.
        ''' </summary>
        Private m_iQuantity As Short
        Private m_dInDate As String
        Private m_sOfficer As String
        Private m_sDescription As String

        '档案数量
        Public Property Quantity() As Short
            Get
                Quantity = m_iQuantity
            End Get
            Set(ByVal Value As Short)
                m_iQuantity = Value
            End Set
        End Property
        '入库时间
        Public Property InDate() As String
            Get
                InDate = m_dInDate
            End Get
            Set(ByVal Value As String)
                m_dInDate = Value
            End Set
        End Property
        '经管人
        Public Property Officer() As String
            Get
                Officer = m_sOfficer
            End Get
            Set(ByVal Value As String)
                m_sOfficer = Value
            End Set
        End Property
        '摘要
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        ''' <summary>
        ''' Quantity, a Short, is bound as VarChar, so 25 travels as "25"; the three strings follow
        ''' as VarChar. None of the four values has a NULL fallback. The Integer result is whatever
        ''' cmmEnd writes into AddGoodsIn.
        ''' </summary>
        Public Function AddGoodsIn(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "addgoodsin")
            With cmmdata.Parameters
                .Add("@Quantity", SqlDbType.VarChar).Value = m_iQuantity
                .Add("@InDate", SqlDbType.VarChar).Value = m_dInDate
                .Add("@Officer", SqlDbType.VarChar).Value = m_sOfficer
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(AddGoodsIn, 2, 3)
        End Function
    End Class


    '增加出库
    Public Class Cls_AddGoodsOut
        Inherits ClToMod.ClsAcNec

        ''' <summary>
        ''' Holds one stock-out entry with the same shape as Cls_AddGoodsIn plus the person who
        ''' takes the items; AddGoodsOut sends five values and returns an Integer.
        ''' </summary>
        Private m_iQuantity As Short
        ''' <summary>
        ''' OutDate, like InDate in Cls_AddGoodsIn, is a String, so its text is sent exactly as set.
        ''' </summary>
        Private m_dOutDate As String
        Private m_sGoodsUser As String
        Private m_sOfficer As String
        Private m_sDescription As String

        '档案数量
        Public Property Quantity() As Short
            Get
                Quantity = m_iQuantity
            End Get
            Set(ByVal Value As Short)
                m_iQuantity = Value
            End Set
        End Property
        '出库时间
        Public Property OutDate() As String
            Get
                OutDate = m_dOutDate
            End Get
            Set(ByVal Value As String)
                m_dOutDate = Value
            End Set
        End Property
        '使用人
        Public Property GoodsUser() As String
            Get
                GoodsUser = m_sGoodsUser
            End Get
            Set(ByVal Value As String)
                m_sGoodsUser = Value
            End Set
        End Property
        '经管人
        Public Property Officer() As String
            Get
                Officer = m_sOfficer
            End Get
            Set(ByVal Value As String)
                m_sOfficer = Value
            End Set
        End Property

        '摘要
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        ''' <summary>
        ''' Same binding pattern as AddGoodsIn: Quantity goes as VarChar text and every string is
        ''' sent as set. cmmEnd is called with 3 and 4 here.
        ''' </summary>
        Public Function AddGoodsOut(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "addgoodsout")
            With cmmdata.Parameters
                .Add("@Quantity", SqlDbType.VarChar).Value = m_iQuantity
                .Add("@OutDate", SqlDbType.VarChar).Value = m_dOutDate
                .Add("@GoodsUser", SqlDbType.VarChar).Value = m_sGoodsUser
                .Add("@Officer", SqlDbType.VarChar).Value = m_sOfficer
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(AddGoodsOut, 3, 4)
        End Function
    End Class

    ''' <summary>
    ''' 增加组用户
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Cls_AddGroupMembers
        Inherits ClToMod.ClsAcNew

        ''' <summary>
        ''' Holds one group-membership row: the group's and the member's numeric IDs, a summary and
        ''' an optional sequence number.
        ''' </summary>
        Private m_iGroupUid As Integer
        Private m_iMemberUid As Integer
        Private m_sDescription As String
        ''' <summary>
        ''' Seq starts at 0, which is sent as 0; only a negative Seq becomes NULL, so a caller that
        ''' wants no sequence must set it below zero, for example to -1.
        ''' </summary>
        Private m_iSeq As Integer

        '增加組成員
        Public Property GroupUid() As Integer
            Get
                GroupUid = m_iGroupUid
            End Get
            Set(ByVal Value As Integer)
                m_iGroupUid = Value
            End Set
        End Property
        Public Property MemberUid() As Integer
            Get
                MemberUid = m_iMemberUid
            End Get
            Set(ByVal Value As Integer)
                m_iMemberUid = Value
            End Set
        End Property
        '摘要
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        Public Property Seq() As Integer
            Get
                Seq = m_iSeq
            End Get
            Set(ByVal Value As Integer)
                m_iSeq = Value
            End Set
        End Property
        ''' <summary>
        ''' GroupUid and MemberUid are Integers bound as VarChar, so an ID of 305 travels as "305";
        ''' Seq is bound as Int or NULL. The Integer result comes from cmmEnd alone.
        ''' </summary>
        Public Function AddGroupMembers(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "AddGroupMembers")
            With cmmdata.Parameters
                .Add("@GroupUid", SqlDbType.VarChar).Value = m_iGroupUid
                .Add("@MemberUid", SqlDbType.VarChar).Value = m_iMemberUid
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                ' Example: Seq = -1 sends NULL, Seq = 0 sends 0, Seq = 3 sends 3.
                .Add("@Seq", SqlDbType.Int).Value = IIf(m_iSeq < 0, DBNull.Value, m_iSeq)

            End With
            cmmEnd(AddGroupMembers, 1, 0)
        End Function
    End Class

    ''' <summary>
    ''' 设置邮件代理
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Cls_AddMailAgent
        Inherits ClToMod.ClsAcNew

        ''' <summary>
        ''' Holds one mail delegation: two user IDs, a time window, a subject and a description. The
        ''' window is kept as text and is turned into and back from Date only inside the FromTime
        ''' and ToTime properties.
        ''' </summary>
        Private m_iCUID As Integer
        Private m_iAUID As Integer
        ''' <summary>
        ''' FromTime and ToTime are stored as Strings written by CStr from a Date, so their text
        ''' follows the current culture's date format at the moment they are set.
        ''' </summary>
        Private m_dFromTime As String
        Private m_dToTime As String
        Private m_sSubject As String
        Private m_sDescription As String
        '代理人 
        Public Property CUID() As Integer
            Get
                CUID = m_iCUID
            End Get
            Set(ByVal Value As Integer)
                m_iCUID = Value
            End Set
        End Property
        '被代理人
        Public Property AUID() As Integer
            Get
                AUID = m_iAUID
            End Get
            Set(ByVal Value As Integer)
                m_iAUID = Value
            End Set
        End Property
        '开始时间
        Public Property FromTime() As Date
            Get
                ' CDate parses the stored text with the current culture, so a value set and read
                ' under the same culture round-trips. CStr of a Date whose time is midnight writes
                ' only the date part, so such a value reads back with its time at 00:00.
                FromTime = CDate(m_dFromTime)
            End Get
            Set(ByVal Value As Date)
                m_dFromTime = CStr(Value)
            End Set
        End Property
        '结束时间
        Public Property ToTime() As Date
            Get
                ToTime = CDate(m_dToTime)
            End Get
            Set(ByVal Value As Date)
                m_dToTime = CStr(Value)
            End Set
        End Property
        '邮件主题
        Public Property Subject() As String
            Get
                Subject = m_sSubject
            End Get
            Set(ByVal Value As String)
                m_sSubject = Value
            End Set
        End Property

        '摘要
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        ''' <summary>
        ''' Takes the connection ByVal, unlike the other methods here, so nothing in this call can
        ''' replace the caller's own connection variable. The IDs go as Int and the strings as
        ''' VarChar.
        ''' </summary>
        Public Function AddMailAgent(ByVal cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "AddMailAgent")
            With cmmdata.Parameters
                .Add("@CUID", SqlDbType.Int).Value = m_iCUID
                .Add("@AUID", SqlDbType.Int).Value = m_iAUID
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                ' The FromTime and ToTime values are the stored CStr text, not Date values, bound
                ' to DateTime parameters, so the conversion from text to date happens when the
                ' parameters are sent.
                .Add("@FromTime", SqlDbType.DateTime).Value = m_dFromTime
                .Add("@ToTime", SqlDbType.DateTime).Value = m_dToTime
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' The DataTable returned is whatever cmmEnd leaves in AddMailAgent, called with 1 and
            ' 0.
            cmmEnd(AddMailAgent, 1, 0)
        End Function
    End Class

    ' 添加邮件接受单位
    ' 不用再加个@MailID了
    Public Class Cls_AddMailTo
        Inherits ClToMod.ClsAcNec

        ''' <summary>
        ''' Holds one routing entry that sends a document to a receiver: batch and sequence,
        ''' handling mode, receiver type and details, the process text, when and by whom it was
        ''' sent, whether a reply is needed, a day limit, the operator's ID, SMS settings and a
        ''' process description. AddMailTo sends all eighteen fields, none with a NULL fallback.
        ''' </summary>
        Private m_iBatch As Short
        Private m_iSequence As Short
        ''' <summary>
        ''' Mode is a String, so codes such as "010" keep their leading zero when sent as VarChar; a
        ''' numeric type would turn that code into 10.
        ''' </summary>
        Private m_sMode As String
        ' 1:单位 2:
        Private m_iMailType As Short
        Private m_sProcess As String
        Private m_sAddress As String
        Private m_sReceiver As String
        Private m_sZip As String
        Private m_sTel As String
        ''' <summary>
        ''' MailToTime is a real Date, unlike the String time fields of the classes above; AddMailTo
        ''' converts it to text before binding.
        ''' </summary>
        Private m_dMailToTime As Date
        Private m_sOfficer As String
        ''' <summary>
        ''' IsAnswer, like MailType, is a Short bound as TinyInt, which holds only 0 to 255, so
        ''' values outside that range cannot be sent.
        ''' </summary>
        Private m_iIsAnswer As Short
        ''' <summary>
        ''' Days is bound as SmallInt with no mapping, so a limit of 0 is sent as 0, which the
        ''' property comment reads as no processing.
        ''' </summary>
        Private m_iDays As Short
        Private m_sDescription As String
        Private m_iUID As Integer
        Private m_iSMS As Short
        Private m_sMphone As String
        Private m_sProcessDesc As String

        '送交序号
        Public Property Batch() As Short
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property
        '文档序号
        Public Property Sequence() As Short
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        '方式 100 传阅  010 会稿  001 阅知
        Public Property Mode() As String
            Get
                Mode = m_sMode
            End Get
            Set(ByVal Value As String)
                m_sMode = Value
            End Set
        End Property
        '接受单位种类 1：本机关内部 2：内部成员 3：外机关（手工输入）
        Public Property MailType() As Short
            Get
                MailType = m_iMailType
            End Get
            Set(ByVal Value As Short)
                m_iMailType = Value
            End Set
        End Property
        '交办事由
        Public Property Process() As String
            Get
                Process = m_sProcess
            End Get
            Set(ByVal Value As String)
                m_sProcess = Value
            End Set
        End Property
        '送交单位
        Public Property Receiver() As String
            Get
                Receiver = m_sReceiver
            End Get
            Set(ByVal Value As String)
                m_sReceiver = Value
            End Set
        End Property
        '邮编
        Public Property Zip() As String
            Get
                Zip = m_sZip
            End Get
            Set(ByVal Value As String)
                m_sZip = Value
            End Set
        End Property
        '电话
        Public Property Tel() As String
            Get
                Tel = m_sTel
            End Get
            Set(ByVal Value As String)
                m_sTel = Value
            End Set
        End Property
        '送交时间
        Public Property MailToTime() As Date
            Get
                MailToTime = m_dMailToTime
            End Get
            Set(ByVal Value As Date)
                m_dMailToTime = Value
            End Set
        End Property
        '经办人
        Public Property Officer() As String
            Get
                Officer = m_sOfficer
            End Get
            Set(ByVal Value As String)
                m_sOfficer = Value
            End Set
        End Property
        '是否答复
        Public Property IsAnswer() As Short
            Get
                IsAnswer = m_iIsAnswer
            End Get
            Set(ByVal Value As Short)
                m_iIsAnswer = Value
            End Set
        End Property
        '限办天数（0:不办）
        Public Property Days() As Short
            Get
                Days = m_iDays
            End Get
            Set(ByVal Value As Short)
                m_iDays = Value
            End Set
        End Property
        '描述评论
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property

        '送交单位地址
        Public Property Address() As String
            Get
                Address = m_sAddress
            End Get
            Set(ByVal Value As String)
                m_sAddress = Value
            End Set
        End Property
        '操作人ID
        Public Property UID() As Integer
            Get
                UID = m_iUID
            End Get
            Set(ByVal Value As Integer)
                m_iUID = Value
            End Set
        End Property

        '是否发送短信
        Public Property SMS() As Short
            Get
                SMS = m_iSMS
            End Get
            Set(ByVal Value As Short)
                m_iSMS = Value
            End Set
        End Property
        '短信接收手号机
        Public Property Mphone() As String
            Get
                Mphone = m_sMphone
            End Get
            Set(ByVal Value As String)
                m_sMphone = Value
            End Set
        End Property

        Public Property ProcessDesc() As String
            Get
                ProcessDesc = m_sProcessDesc
            End Get
            Set(ByVal Value As String)
                m_sProcessDesc = Value
            End Set
        End Property

        '增加办理信息
        Public Function AddMailTo(ByRef cnndata As SqlConnection) As DataTable
            ' Binds numbers with narrow SQL types: Batch, Sequence, Days and SMS as SmallInt,
            ' MailType and IsAnswer as TinyInt, UID as Int. All text fields, Mode among them, go
            ' as VarChar; the order of adds differs from the field order.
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
                ' regional settings. An unset MailToTime sends the text of January 1, year 1,
                ' not NULL.
                .Add("@MailToTime", SqlDbType.VarChar).Value = m_dMailToTime.ToString("s", System.Globalization.CultureInfo.InvariantCulture)
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@UID", SqlDbType.Int).Value = m_iUID
                .Add("@SMS", SqlDbType.SmallInt).Value = m_iSMS
                .Add("@Mphone", SqlDbType.VarChar).Value = m_sMphone
                .Add("@ProcessDesc", SqlDbType.VarChar).Value = m_sProcessDesc

            End With
            ' cmmEnd receives the return variable AddMailTo with 6, 13 and 999; the DataTable
            ' comes back only through it.
            cmmEnd(AddMailTo, 6, 13, 999)
        End Function

    End Class

    '增加送交单位栏目公文附件

    Public Class Cls_AddMail_Attach
        Inherits ClToMod.ClsAcNec

        ''' <summary>
        ''' Holds one attachment for a routed batch: the batch number, a title, a suffix, a size and
        ''' a Date. AddMail_Attach binds all five and returns a DataTable.
        ''' </summary>
        Private m_iBatch As Short
        Private m_sSubject As String
        Private m_sSuffix As String
        Private m_iSize As Integer
        ''' <summary>
        ''' FileDate is a Date here, while Cls_AddFile and Cls_AddFile_Ext keep a field of the same
        ''' name as a String.
        ''' </summary>
        Private m_dFileDate As Date

        Public Property Batch() As Short
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property
        '文件标题
        Public Property Subject() As String
            Get
                Subject = m_sSubject
            End Get
            Set(ByVal Value As String)
                m_sSubject = Value
            End Set
        End Property
        '文件后缀
        Public Property Suffix() As String
            Get
                Suffix = m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property
        '日期
        Public Property FileDate() As Date
            Get
                FileDate = m_dFileDate
            End Get
            Set(ByVal Value As Date)
                m_dFileDate = Value
            End Set
        End Property
        '文件大小
        Public Property Size() As Integer
            Get
                Size = m_iSize
            End Get
            Set(ByVal Value As Integer)
                m_iSize = Value
            End Set
        End Property
        ''' <summary>
        ''' Binds Batch as SmallInt and Size as Int; FileDate is converted to text before binding,
        ''' so its parameter is VarChar rather than DateTime. cmmEnd receives AddMail_Attach with 1,
        ''' 0 and 999.
        ''' </summary>
        Public Function AddMail_Attach(ByRef cnndata As SqlConnection) As DataTable

            cmmStar(cnndata, "AddMail_Attach")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                ' FileDate is sent in the sortable ISO 8601 form, as MailToTime, so the text does
                ' not vary with regional settings. An unset value sends year 1 as text.
                .Add("@FileDate", SqlDbType.VarChar).Value = m_dFileDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture)
                .Add("@Size", SqlDbType.Int).Value = m_iSize
            End With
            cmmEnd(AddMail_Attach, 1, 0, 999)
        End Function

    End Class
    '增加印刷
    Public Class Cls_AddPaper
        Inherits ClToMod.ClsAcNec

        ''' <summary>
        ''' The field is a Short while the Quantity property is an Integer, so the setter narrows
        ''' each value: 500 is stored as is, but with VB's default overflow checking a value outside
        ''' -32768 to 32767 raises an OverflowException on assignment.
        ''' </summary>
        Private m_iQuantity As Short

        Public Property Quantity() As Integer
            Get
                Quantity = m_iQuantity
            End Get
            Set(ByVal Value As Integer)
                m_iQuantity = Value
            End Set
        End Property
        ''' <summary>
        ''' Sends the single Quantity as VarChar text, so 500 travels as "500"; the Integer result
        ''' is whatever cmmEnd writes into AddPaper.
        ''' </summary>
        Public Function AddPaper(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "AddPaper")
            With cmmdata.Parameters
                .Add("@Quantity", SqlDbType.VarChar).Value = m_iQuantity
            End With
            cmmEnd(AddPaper, 1, 0)
        End Function

    End Class

    ' 增加办理轨迹
    Public Class Cls_AddProcessTrace
        Inherits ClToMod.ClsAcNec

        ''' <summary>
        ''' Holds one step in a document's handling trail: the mail, batch and file numbers, when
        ''' the step happened, the mode and process text, sender and receiver names, an SMS phone, a
        ''' description, and two spare slots each for integers, strings and dates.
        ''' </summary>
        Private m_iMailID As Long
        Private m_iBatch As Integer
        Private m_iSequence As Integer
        Private m_dPSDate As Date
        ''' <summary>
        ''' Mode is a Short sent as TinyInt, so it must be 0 to 255; the property comment lists 1 to
        ''' 3 but nothing here checks that.
        ''' </summary>
        Private m_iMode As Short
        Private m_sProcess As String
        Private m_sCNameR As String
        Private m_sCNameT As String
        Private m_sSMSPhone As String
        Private m_sDescription As String
        Private m_iPSint1 As Integer
        Private m_iPSint2 As Integer
        Private m_sPSChar1 As String
        Private m_sPSChar2 As String
        ''' <summary>
        ''' PSDate1 and PSDate2 start at Date.MinValue, the value AddProcessTrace treats as unset.
        ''' </summary>
        Private m_dPSDate1 As Date
        Private m_dPSDate2 As Date

        '邮件ID
        Public Property MailID() As Long
            Get
                MailID = m_iMailID
            End Get
            Set(ByVal Value As Long)
                m_iMailID = Value
            End Set
        End Property
        '二级单位序号
        Public Property Batch() As Integer
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal Value As Integer)
                m_iBatch = Value
            End Set
        End Property
        '文件序号
        Public Property Sequence() As Integer
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Integer)
                m_iSequence = Value
            End Set
        End Property
        '办理时间
        Public Property PSDate() As Date
            Get
                PSDate = m_dPSDate
            End Get
            Set(ByVal Value As Date)
                m_dPSDate = Value
            End Set
        End Property
        '办理方式  1：传阅，2：会稿   3：阅知
        Public Property Mode() As Short
            Get
                Mode = m_iMode
            End Get
            Set(ByVal Value As Short)
                m_iMode = Value
            End Set
        End Property
        '办理过程
        Public Property Process() As String
            Get
                Process = m_sProcess
            End Get
            Set(ByVal Value As String)
                m_sProcess = Value
            End Set
        End Property
        '发送用户名（呈送人）
        Public Property CNameR() As String
            Get
                CNameR = m_sCNameR
            End Get
            Set(ByVal Value As String)
                m_sCNameR = Value
            End Set
        End Property

        '收件用户名（接受人）
        Public Property CNameT() As String
            Get
                CNameT = m_sCNameT
            End Get
            Set(ByVal Value As String)
                m_sCNameT = Value
            End Set
        End Property
        '短信接收手机号码
        Public Property SMSPhone() As String
            Get
                SMSPhone = m_sSMSPhone
            End Get
            Set(ByVal Value As String)
                m_sSMSPhone = Value
            End Set
        End Property
        '描述评论
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        Public Property PSint1() As Integer
            Get
                PSint1 = m_iPSint1
            End Get
            Set(ByVal Value As Integer)
                m_iPSint1 = Value
            End Set
        End Property
        Public Property PSint2() As Integer
            Get
                PSint2 = m_iPSint2
            End Get
            Set(ByVal Value As Integer)
                m_iPSint2 = Value
            End Set
        End Property
        Public Property PSChar1() As String
            Get
                PSChar1 = m_sPSChar1
            End Get
            Set(ByVal Value As String)
                m_sPSChar1 = Value
            End Set
        End Property

        Public Property PSChar2() As String
            Get
                PSChar2 = m_sPSChar2
            End Get
            Set(ByVal Value As String)
                m_sPSChar2 = Value
            End Set
        End Property
        Public Property PSDate1() As Date
            Get
                PSDate1 = m_dPSDate1
            End Get
            Set(ByVal Value As Date)
                m_dPSDate1 = Value
            End Set
        End Property
        Public Property PSDate2() As Date
            Get
                PSDate2 = m_dPSDate2
            End Get
            Set(ByVal Value As Date)
                m_dPSDate2 = Value
            End Set
        End Property
        '增加办理轨迹
        Public Function AddProcessTrace(ByRef cnndata As SqlConnection) As DataTable

            ' Sends 16 trace fields. Numeric fields left unset go as 0, PSDate must be set, and
            ' PSDate1 and PSDate2 left unset go as NULL.
            cmmStar(cnndata, "AddProcessTrace")

            With cmmdata.Parameters
                ' MailID has no sentinel in this class, unlike the -1 used by Cls_AddDayBook, so a
                ' trace step with no mail set is sent with 0.
                .Add("@MailID", SqlDbType.BigInt).Value = m_iMailID
                .Add("@Batch", SqlDbType.Int).Value = m_iBatch
                .Add("@Sequence", SqlDbType.Int).Value = m_iSequence
                ' SQL Server's datetime cannot hold dates before 1753. A Date never assigned is
                ' January 1 of year 1, so PSDate must be set, or the command fails when it runs.
                .Add("@PSDate", SqlDbType.DateTime).Value = m_dPSDate
                .Add("@Mode", SqlDbType.TinyInt).Value = m_iMode
                .Add("@Process", SqlDbType.VarChar).Value = m_sProcess
                .Add("@CNameR", SqlDbType.VarChar).Value = m_sCNameR
                .Add("@CNameT", SqlDbType.VarChar).Value = m_sCNameT
                .Add("@SMSPhone", SqlDbType.VarChar).Value = m_sSMSPhone
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@PSint1", SqlDbType.Int).Value = m_iPSint1
                .Add("@PSint2", SqlDbType.Int).Value = m_iPSint2
                .Add("@PSChar1", SqlDbType.VarChar).Value = m_sPSChar1
                .Add("@PSChar2", SqlDbType.VarChar).Value = m_sPSChar2
                ' PSDate1 and PSDate2 go out as NULL when left unset. A value that is set must be
                ' a date from 1753 on.
                .Add("@PSDate1", SqlDbType.DateTime).Value = If(m_dPSDate1 = Date.MinValue, CObj(DBNull.Value), m_dPSDate1)
                ' The If operator evaluates only the arm it chooses, unlike the IIf calls
                ' elsewhere in this module; CObj gives DBNull.Value the Object type so both arms
                ' share one result type.
                .Add("@PSDate2", SqlDbType.DateTime).Value = If(m_dPSDate2 = Date.MinValue, CObj(DBNull.Value), m_dPSDate2)

            End With
            ' AddProcessTrace is the return variable passed to cmmEnd with 1, 0 and 999; the
            ' DataTable comes back only through it.
            cmmEnd(AddProcessTrace, 1, 0, 999)
        End Function
    End Class

    '增加用户注册表
    Public Class Cls_AddRegUser
        Inherits ClToMod.ClsAcNex

        ''' <summary>
        ''' Holds a self-registration record: account and password, a display name, email, an ID
        ''' number, several phones, work and home addresses with postcodes, a post, a summary, a
        ''' category ID, XingBie and a birthday. AddRegUser sends all nineteen values and calls
        ''' cmmStar with the name RegUser, not AddRegUser.
        ''' </summary>
        Private m_sPassword As String
        '用户账户
        Private m_sUserName As String
        '用户姓名
        Private m_sUserCName As String
        Private m_sEmail As String
        '身份证号码
        Private m_sSFZ As String
        ' 办公室电话 BGDH
        Private m_sBGDH As String
        Private m_sJTDH As String
        Private m_sYDDH As String
        '工作单位
        Private m_sGZDW As String
        '单位地址 DWDZ
        Private m_sDWDZ As String
        '邮编 DWYB
        Private m_sDWYB As String
        Private m_sSZBM As String
        '现职位 
        Private m_sDRZW As String
        '家庭住址 JTDZ
        Private m_sJTDZ As String
        '家庭住址邮编 JTYB
        Private m_sJTYB As String
        '摘要
        Private m_sDescription As String
        ' 注册分类ID
        Private m_iCateGoryID As Integer
        Private m_sXingBie As String
        ''' <summary>
        ''' BirthDay text is written by CStr from a Date and read back with CDate, so it follows the
        ''' current culture in both directions; until BirthDay is set the field holds Nothing.
        ''' </summary>
        Private m_sBirthDay As String

        '密码
        Public Property Password() As String
            Get
                Password = m_sPassword
            End Get
            Set(ByVal Value As String)
                m_sPassword = Value
            End Set
        End Property
        '用户账户
        Public Property UserName() As String
            Get
                UserName = m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property
        '用户姓名
        Public Property UserCName() As String
            Get
                UserCName = m_sUserCName
            End Get
            Set(ByVal Value As String)
                m_sUserCName = Value
            End Set
        End Property
        '邮箱
        Public Property Email() As String
            Get
                Email = m_sEmail
            End Get
            Set(ByVal Value As String)
                m_sEmail = Value
            End Set
        End Property
        '身份证号码
        Public Property SFZ() As String
            Get
                SFZ = m_sSFZ
            End Get
            Set(ByVal Value As String)
                m_sSFZ = Value
            End Set
        End Property
        ' 办公室电话 BGDH
        Public Property BGDH() As String
            Get
                BGDH = m_sBGDH
            End Get
            Set(ByVal Value As String)
                m_sBGDH = Value
            End Set
        End Property
        Public Property JTDH() As String
            Get
                JTDH = m_sJTDH
            End Get
            Set(ByVal Value As String)
                m_sJTDH = Value
            End Set
        End Property
        Public Property YDDH() As String
            Get
                YDDH = m_sYDDH
            End Get
            Set(ByVal Value As String)
                m_sYDDH = Value
            End Set
        End Property
        '工作单位
        Public Property GZDW() As String
            Get
                GZDW = m_sGZDW
            End Get
            Set(ByVal Value As String)
                m_sGZDW = Value
            End Set
        End Property
        '单位地址 DWDZ
        Public Property DWDZ() As String
            Get
                DWDZ = m_sDWDZ
            End Get
            Set(ByVal Value As String)
                m_sDWDZ = Value
            End Set
        End Property

        '邮编 DWYB
        Public Property DWYB() As String
            Get
                DWYB = m_sDWYB
            End Get
            Set(ByVal Value As String)
                m_sDWYB = Value
            End Set
        End Property
        Public Property SZBM() As String
            Get
                SZBM = m_sSZBM
            End Get
            Set(ByVal Value As String)
                m_sSZBM = Value
            End Set
        End Property

        '现职位 
        Public Property DRZW() As String
            Get
                DRZW = m_sDRZW
            End Get
            Set(ByVal Value As String)
                m_sDRZW = Value
            End Set
        End Property
        '家庭住址 JTDZ
        Public Property JTDZ() As String
            Get
                JTDZ = m_sJTDZ
            End Get
            Set(ByVal Value As String)
                m_sJTDZ = Value
            End Set
        End Property

        '家庭住址邮编 JTYB
        Public Property JTYB() As String
            Get
                JTYB = m_sJTYB
            End Get
            Set(ByVal Value As String)
                m_sJTYB = Value
            End Set
        End Property

        '摘要
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        ' 注册分类ID
        Public Property CateGoryID() As Integer
            Get
                CateGoryID = m_iCateGoryID
            End Get
            Set(ByVal Value As Integer)
                m_iCateGoryID = Value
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
        Public Property BirthDay() As Date
            Get
                BirthDay = CDate(m_sBirthDay)
            End Get
            Set(ByVal Value As Date)
                m_sBirthDay = CStr(Value)
            End Set
        End Property
        Public Function AddRegUser(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "RegUser")
            With cmmdata.Parameters
                .Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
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
                .Add("@CateGoryID", SqlDbType.Int).Value = m_iCateGoryID
                .Add("@XingBie", SqlDbType.VarChar).Value = m_sXingBie
                ' m_sBirthDay is the CStr text, not a Date, so this DateTime parameter converts
                ' that text when the command is sent.
                .Add("@BirthDay", SqlDbType.DateTime).Value = m_sBirthDay

            End With
            cmmEnd(AddRegUser, 1, 0, 999)

        End Function

    End Class
    '增加权限角色
    Public Class Cls_AddRole
        Inherits ClToMod.ClsAcNew

        ''' <summary>
        ''' Holds a role with a numeric ID, a right ID, a name and a description; AddRole sends all
        ''' four and returns a DataTable.
        ''' </summary>
        Private m_iID As Integer
        Private m_iRightID As Integer
        Private m_sName As String
        Private m_sDescription As String
        '权限角色ID
        Public Property ID() As Integer
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        '权限ID
        Public Property RightID() As Integer
            Get
                RightID = m_iRightID
            End Get
            Set(ByVal Value As Integer)
                m_iRightID = Value
            End Set
        End Property
        '权限名称
        Public Property Name() As String
            Get
                Name = m_sName
            End Get
            Set(ByVal Value As String)
                m_sName = Value
            End Set
        End Property

        '中文名称
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        ''' <summary>
        ''' ID and RightID are Integers bound as VarChar, so role 7 with right 12 travels as "7" and
        ''' "12". cmmEnd receives the return variable AddRole with 3 and 3.
        ''' </summary>
        Public Function AddRole(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "AddRole")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.VarChar).Value = m_iID
                .Add("@RightID", SqlDbType.VarChar).Value = m_iRightID
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(AddRole, 3, 3)
        End Function
    End Class
    '增加服务器
    Public Class Cls_AddServer
        Inherits ClToMod.ClsAcNew

        ''' <summary>
        ''' Holds a server entry: a role name and its password, a name for the server and a
        ''' description; AddServer sends all four and returns an Integer.
        ''' </summary>
        Private m_sRoleName As String
        '角色密码
        Private m_sRolePassword As String
        Private m_sName As String
        ' 描述
        Private m_sDescription As String

        Public Property RoleName() As String
            Get
                RoleName = m_sRoleName
            End Get
            Set(ByVal Value As String)
                m_sRoleName = Value
            End Set
        End Property
        '角色密码
        Public Property RolePassword() As String
            Get
                RolePassword = m_sRolePassword
            End Get
            Set(ByVal Value As String)
                m_sRolePassword = Value
            End Set
        End Property
        '服务器标识
        Public Property Name() As String
            Get
                Name = m_sName
            End Get
            Set(ByVal Value As String)
                m_sName = Value
            End Set
        End Property

        '摘要
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        Public Function AddServer(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "AddServer")
            With cmmdata.Parameters
                .Add("@RolePslwd", SqlDbType.VarChar).Value = m_sRolePassword
                .Add("@RoleName", SqlDbType.VarChar).Value = m_sRoleName
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            cmmEnd(AddServer, 1, 3)
        End Function
    End Class
    ' 增加System系统信息
    Public Class Cls_AddQuatatix_Sys
        Inherits ClToMod.ClsAcNew

        ''' <summary>
        ''' Holds one name and value pair of system information, both kept and sent as text.
        ''' </summary>
        Private m_sInfoName As String
        Private m_sInfoValue As String
        '栏目ID,回临时用户的URL
        Public Property InfoName() As String
            Get
                InfoName = m_sInfoName
            End Get
            Set(ByVal Value As String)
                m_sInfoName = Value
            End Set
        End Property


        '标题
        Public Property InfoValue() As String
            Get
                InfoValue = m_sInfoValue
            End Get
            Set(ByVal Value As String)
                m_sInfoValue = Value
            End Set
        End Property
        '增加系统信息
        Public Function AddQuatatix_Sys(ByRef cnndata As SqlConnection) As Integer
            ' Sends InfoName and InfoValue as VarChar with no NULL handling, so a value never set
            ' is bound as Nothing. Returns the Integer that cmmEnd leaves in AddQuatatix_Sys.
            cmmStar(cnndata, "AddQuatatix_Sys")
            With cmmdata.Parameters
                .Add("@InfoName", SqlDbType.VarChar).Value = m_sInfoName
                .Add("@InfoValue", SqlDbType.VarChar).Value = m_sInfoValue

            End With
            cmmEnd(AddQuatatix_Sys, 1, 1)

        End Function
    End Class
    ' 增加用户
    Public Class Cls_AddUser
        Inherits ClToMod.ClsAcNew

        ''' <summary>
        ''' UidMode is a String even though its property comment describes numeric ranges; no
        ''' comparison is made here, and the text is sent as set.
        ''' </summary>
        Private m_sUidMode As String
        Private m_sName As String
        Private m_sCName As String
        Private m_sAddress As String
        Private m_sZip As String
        Private m_sTel As String
        Private m_sMailBox As String
        Private m_sEmail As String
        Private m_sUserPassword As String
        ' 描述
        Private m_sDescription As String
        ''' <summary>
        ''' Pw is a Short, but AddUser binds it as VarChar, so a Pw of 1 travels as "1".
        ''' </summary>
        Private m_iPw As Short

        '用户方式 >1000 是AD组织机构 < 1000 临时组, =0用户表绑定用户, = -1 临时机构 = -2 临时用户 
        Public Property UidMode() As String
            Get
                UidMode = m_sUidMode
            End Get
            Set(ByVal Value As String)
                m_sUidMode = Value
            End Set
        End Property

        '用户名
        Public Property Name() As String
            Get
                Name = m_sName
            End Get
            Set(ByVal Value As String)
                m_sName = Value
            End Set
        End Property
        '姓名
        Public Property CName() As String
            Get
                CName = m_sCName
            End Get
            Set(ByVal Value As String)
                m_sCName = Value
            End Set
        End Property
        '通信地址
        Public Property Address() As String
            Get
                Address = m_sAddress
            End Get
            Set(ByVal Value As String)
                m_sAddress = Value
            End Set
        End Property
        '邮编
        Public Property Zip() As String
            Get
                Zip = m_sZip
            End Get
            Set(ByVal Value As String)
                m_sZip = Value
            End Set
        End Property

        '手机号码
        Public Property Tel() As String
            Get
                Tel = m_sTel
            End Get
            Set(ByVal Value As String)
                m_sTel = Value
            End Set
        End Property
        '公文接受机构
        Public Property MailBox() As String
            Get
                MailBox = m_sMailBox
            End Get
            Set(ByVal Value As String)
                m_sMailBox = Value
            End Set
        End Property
        '邮箱
        Public Property Email() As String
            Get
                Email = m_sEmail
            End Get
            Set(ByVal Value As String)
                m_sEmail = Value
            End Set
        End Property
        '个人密码
        Public Property UserPassword() As String
            Get
                UserPassword = m_sUserPassword
            End Get
            Set(ByVal Value As String)
                m_sUserPassword = Value
            End Set
        End Property

        '备注
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property

        Public Property Pw() As Short
            Get
                Pw = m_iPw
            End Get
            Set(ByVal Value As Short)
                m_iPw = Value
            End Set
        End Property

        Public Function AddUser(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "AddUser")
            With cmmdata.Parameters
                .Add("@UidMode", SqlDbType.VarChar).Value = m_sUidMode
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@CName", SqlDbType.VarChar).Value = m_sCName
                .Add("@Address", SqlDbType.VarChar).Value = m_sAddress
                .Add("@Zip", SqlDbType.VarChar).Value = m_sZip
                .Add("@Tel", SqlDbType.VarChar).Value = m_sTel

                .Add("@MailBox", SqlDbType.VarChar).Value = m_sMailBox
                .Add("@Email", SqlDbType.VarChar).Value = m_sEmail
                .Add("@UserPslwd", SqlDbType.VarChar).Value = m_sUserPassword

                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@Pw", SqlDbType.VarChar).Value = m_iPw
            End With
            cmmEnd(AddUser, 1, 0)
        End Function

    End Class
    '增加用户权限
    Public Class Cls_AddUserRight
        Inherits ClToMod.ClsAcNew

        ''' <summary>
        ''' Holds a single grant: a user ID, the target ID, a role choice and a classification
        ''' level. AddUserRight sends all four and returns an Integer.
        ''' </summary>
        Private m_iUid As Integer
        ''' <summary>
        ''' The ID property takes a Long but this field is an Integer, so only values from
        ''' -2147483648 to 2147483647 can be stored; with VB's default overflow checking a larger
        ''' Long raises an OverflowException in the setter.
        ''' </summary>
        Private m_iID As Integer
        Private m_iSlRole As Integer
        Private m_iSlMj As Short
        '用户ID
        Public Property Uid() As Integer
            Get
                Uid = m_iUid
            End Get
            Set(ByVal Value As Integer)
                m_iUid = Value
            End Set
        End Property
        ' 权限ID; 栏目ID===表栏目,文件ID===表文件,Contentid===内容到期分拣,ArchiveNo===档号分拣,Category  to Id====分类分拣
        Public Property ID() As Long
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Long)
                m_iID = Value
            End Set
        End Property
        '角色 ID 0:栏目中所有权限，-1 栏目中用户所有权限,0< 具体角色ID
        Public Property Slrole() As Integer
            Get
                Slrole = m_iSlRole
            End Get
            Set(ByVal Value As Integer)
                m_iSlRole = Value
            End Set
        End Property
        '密级ID
        Public Property SlMj() As Short
            Get
                SlMj = m_iSlMj
            End Get
            Set(ByVal Value As Short)
                m_iSlMj = Value
            End Set
        End Property
        '增加用户权限
        Public Function AddUserRight(ByRef cnndata As SqlConnection) As Integer
            ' Uid and SlRole go as Int, ID as BigInt although it can hold only Integer values, and
            ' SlMj as TinyInt, so SlMj must be 0 to 255. Example: Slrole = -1 and SlMj = 2 are
            ' sent as -1 and 2.
            cmmStar(cnndata, "AddUserRight")
            With cmmdata.Parameters
                .Add("@Uid", SqlDbType.Int).Value = m_iUid
                .Add("@ID", SqlDbType.BigInt).Value = m_iID
                .Add("@SlRole", SqlDbType.Int).Value = m_iSlRole
                .Add("@SlMj", SqlDbType.TinyInt).Value = m_iSlMj
            End With
            cmmEnd(AddUserRight, 1, 0)
        End Function
    End Class

    '全文检索
    Public Class ClsAllf
        Inherits ClToMod.ClsAcNec

        ''' <summary>
        ''' Base for the two search classes: it holds a search key, a range given by T1 and T2,
        ''' flags choosing which data to search, a search mode, a catalog node, an XML count and an
        ''' ordering string. Its helper Allf is Protected, so callers reach it only through
        ''' Cls_AllFind and Cls_AllFindX, which differ only in the name they pass.
        ''' </summary>
        Private m_sKeyX As String
        Private m_sT1 As String
        Private m_sT2 As String
        ''' <summary>
        ''' FullText, OtherField, CateGory and Catalog are Shorts bound as TinyInt, so each must
        ''' stay within 0 to 255.
        ''' </summary>
        Private m_iFullText As Short
        Private m_iOtherField As Short
        Private m_iCateGory As Short
        Private m_iCatalog As Short
        '查询次数
        Private m_iXML As Short
        ''' <summary>
        ''' StrOrder is sent only when the name passed to Allf is AllFind; with AllFindX it is never
        ''' added, so setting it there has no effect.
        ''' </summary>
        Private m_sStrOrder As String

        '检索关键字
        Public Property KeyX() As String
            Set(ByVal Value As String)
                m_sKeyX = Value
            End Set
            Get
                KeyX = m_sKeyX
            End Get
        End Property
        '检索起始字段
        Public Property T1() As String
            Set(ByVal Value As String)
                m_sT1 = Value
            End Set
            Get
                T1 = m_sT1
            End Get
        End Property
        '检索终止字段
        Public Property T2() As String
            Set(ByVal Value As String)
                m_sT2 = Value
            End Set
            Get
                T2 = m_sT2
            End Get
        End Property
        '是否包含全文检索
        Public Property FullText() As Short
            Set(ByVal Value As Short)
                m_iFullText = Value
            End Set
            Get
                FullText = m_iFullText
            End Get
        End Property
        '是否包含普通字段
        Public Property OtherField() As Short
            Set(ByVal Value As Short)
                m_iOtherField = Value
            End Set
            Get
                OtherField = m_iOtherField
            End Get
        End Property
        ' '查询方式：1  按文档检索，2：按文件检索，3：按全宗检索，4：按组合全宗检索
        Public Property CateGory() As Short
            Get
                CateGory = m_iCateGory
            End Get
            Set(ByVal Value As Short)
                m_iCateGory = Value
            End Set
        End Property
        'Id======目录树树形  iCatalog 为分类节点0 </>0
        Public Property Catalog() As Short
            Set(ByVal Value As Short)
                m_iCatalog = Value
            End Set
            Get
                Catalog = m_iCatalog
            End Get
        End Property
        '查询次数
        Public Property XML() As Short
            Set(ByVal Value As Short)
                m_iXML = Value
            End Set
            Get
                XML = m_iXML
            End Get
        End Property
        Public Property StrOrder() As String
            Set(ByVal Value As String)
                m_sStrOrder = Value
            End Set
            Get
                StrOrder = m_sStrOrder
            End Get
        End Property
        ''' <summary>
        ''' Binds the eight shared search values, the four flags as TinyInt and XML as SmallInt,
        ''' then adds StrOrder only for AllFind. cmmStar receives Sname, so one parameter list
        ''' serves both searches.
        ''' </summary>
        Protected Function Allf(ByRef cnndata As SqlConnection, ByVal Sname As String) As DataTable
            cmmStar(cnndata, Sname)
            With cmmdata.Parameters
                .Add("@KeyX", SqlDbType.VarChar).Value = m_sKeyX
                .Add("@T1", SqlDbType.VarChar).Value = m_sT1
                .Add("@T2", SqlDbType.VarChar).Value = m_sT2
                .Add("@FullText", SqlDbType.TinyInt).Value = m_iFullText
                .Add("@OtherField", SqlDbType.TinyInt).Value = m_iOtherField
                .Add("@CateGory", SqlDbType.TinyInt).Value = m_iCateGory
                .Add("@Catalog", SqlDbType.TinyInt).Value = m_iCatalog
                .Add("@XML", SqlDbType.SmallInt).Value = m_iXML
                ' The string = compares under the project's Option Compare setting, binary by
                ' default, so only the exact spelling AllFind adds StrOrder; a lowercase allfind
                ' would skip it.
                If Sname = "AllFind" Then
                    .Add("@StrOrder", SqlDbType.VarChar).Value = m_sStrOrder
                End If
            End With
            ' Allf here is the helper's own return variable; both subclasses return it unchanged.
            cmmEnd(Allf, 1, 0, 999)
        End Function
    End Class


    ''' <summary>
    ''' 全文检索
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Cls_AllFind
        Inherits ClsAllf

        ''' <summary>
        ''' Passes the name AllFind, so StrOrder is included along with the eight shared values.
        ''' </summary>
        Public Function AllFind(ByRef cnndata As SqlConnection) As DataTable
            Return MyBase.Allf(cnndata, "AllFind")
        End Function

    End Class
    ''' <summary>
    ''' Takes the same inputs as Cls_AllFind but passes AllFindX, so Allf leaves StrOrder out of the
    ''' parameters.
    ''' </summary>
    Public Class Cls_AllFindX
        Inherits ClsAllf

        Public Function AllFindX(ByRef cnndata As SqlConnection) As DataTable
            Return MyBase.Allf(cnndata, "AllFindX")
        End Function

    End Class

    '存在相同的档号吗？
    Public Class Cls_ArchiveNoFound
        Inherits ClToMod.ClsAcNex

        ''' <summary>
        ''' Holds one archive number to check for duplicates; the answer comes back through an
        ''' output parameter rather than a result set.
        ''' </summary>
        Private m_sArchiveNo As String
        '档号
        Public Property ArchiveNO() As String
            Get
                ArchiveNO = m_sArchiveNo
            End Get
            Set(ByVal Value As String)
                m_sArchiveNo = Value
            End Set
        End Property
        '不存在相同的档号
        Public Function ArchiveNoFound(ByRef cnndata As SqlConnection) As Short
            ' Adds @ArchiveNo as input and @IsFound as a TinyInt output that carries no value of
            ' its own; any value it holds afterwards is set by the command when it runs.
            cmmStar(cnndata, "ArchiveNoFound")
            With cmmdata.Parameters
                .Add("@ArchiveNo", SqlDbType.VarChar).Value = m_sArchiveNo
                .Add("@IsFound", SqlDbType.TinyInt).Direction = ParameterDirection.Output
            End With
            cmmEnd(ArchiveNoFound, 1, 0)
            ' Read only after cmmEnd, since an output parameter has a value only once the command
            ' has run. This assignment replaces whatever cmmEnd put in ArchiveNoFound, so the
            ' method returns the @IsFound value converted to Short; an output of 1 returns 1.
            ArchiveNoFound = CShort(cmmdata.Parameters("@IsFound").Value)
        End Function

    End Class

    '附加数据库  AttachDatabase
    Public Class Cls_AttachDatabase
        Inherits ClToMod.ClsAcNex

        '数据库名称
        Private m_sDatabaseName As String
        ''' <summary>
        ''' Holds what is needed to attach a database: its name, a role name, that role's password
        ''' and a path.
        ''' </summary>
        Private m_sQuatatixRole As String
        Private m_sRolePassword As String
        Private m_sRPath As String

        '数据库名称
        Public Property DatabaseName() As String
            Get
                DatabaseName = m_sDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sDatabaseName = Value
            End Set
        End Property
        '角色
        Public Property QuatatixRole() As String
            Get
                QuatatixRole = m_sQuatatixRole
            End Get
            Set(ByVal Value As String)
                m_sQuatatixRole = Value
            End Set
        End Property
        '密码
        Public Property RolePassword() As String
            Get
                RolePassword = m_sRolePassword
            End Get
            Set(ByVal Value As String)
                m_sRolePassword = Value
            End Set
        End Property
        '备份、还原路径
        Public Property RPath() As String
            Get
                RPath = m_sRPath
            End Get
            Set(ByVal Value As String)
                m_sRPath = Value
            End Set
        End Property
        Public Function AttachDatabase(ByRef cnndata As SqlConnection) As Integer
            cmmStar(cnndata, "AttachDatabase")
            With cmmdata.Parameters
                .Add("@DatabaseName", SqlDbType.VarChar).Value = m_sDatabaseName
                .Add("@QuatatixRole", SqlDbType.VarChar).Value = m_sQuatatixRole
                .Add("@RolePslwd", SqlDbType.VarChar).Value = m_sRolePassword
                .Add("@RPath", SqlDbType.VarChar).Value = m_sRPath
            End With
            cmmEnd(AttachDatabase, 1, 0)
        End Function
    End Class

    '自动统计报表
    Public Class Cls_AutoTotalF
        Inherits ClToMod.ClsAcNec

        '统计方式（ TP 1  时间，TP 2  状态）
        Private m_iTP As Short
        '统计报表方式（TM 1 年 ， TM 2 季，TM 3 月）
        Private m_iTM As Short
        ''' <summary>
        ''' Holds the inputs for an automatic report: TP and TM, an optional CreatorF filter and a
        ''' start and end Date.
        ''' </summary>
        Private m_sCreatorF As String
        Private m_dSdate As Date
        Private m_dEdate As Date

        '统计方式（ TP 1  时间，TP 2  状态）
        Public Property TP() As Short
            Get
                TP = m_iTP
            End Get
            Set(ByVal Value As Short)
                m_iTP = Value
            End Set
        End Property
        '统计报表方式（TM 1 年 ， TM 2 季，TM 3 月）
        Public Property TM() As Short
            Get
                TM = m_iTM
            End Get
            Set(ByVal Value As Short)
                m_iTM = Value
            End Set
        End Property
        '处理人 ALL 所有，<>Nall 处理人
        Public Property CreatorF() As String
            Get
                CreatorF = m_sCreatorF
            End Get
            Set(ByVal Value As String)
                m_sCreatorF = Value
            End Set
        End Property
        Public Property Sdate() As Date
            Get
                Sdate = m_dSdate
            End Get
            Set(ByVal Value As Date)
                m_dSdate = Value
            End Set
        End Property
        Public Property Edate() As Date
            Get
                Edate = m_dEdate
            End Get
            Set(ByVal Value As Date)
                m_dEdate = Value
            End Set
        End Property
        '统计
        Public Function AutoTotalF(ByRef cnndata As SqlConnection) As DataTable
            ' TP and TM go as TinyInt, so each must be 0 to 255. Sdate and Edate are sent as
            ' DateTime with no NULL fallback, so both need real dates before the call.
            cmmStar(cnndata, "AutoTotalF")
            With cmmdata.Parameters
                .Add("@TP", SqlDbType.TinyInt).Value = m_iTP
                .Add("@TM", SqlDbType.TinyInt).Value = m_iTM
                ' VB's = treats Nothing and a zero-length string as equal, so CreatorF left unset
                ' or set to an empty string is sent as NULL; any other text, such as ALL, is sent
                ' as given.
                .Add("@CreatorF", SqlDbType.VarChar).Value = IIf(m_sCreatorF = Nothing, DBNull.Value, m_sCreatorF)
                .Add("@Sdate", SqlDbType.DateTime).Value = m_dSdate
                .Add("@Edate", SqlDbType.DateTime).Value = m_dEdate

            End With
            ' AutoTotalF is the return variable passed to cmmEnd with 1, 0 and 999; the DataTable
            ' the caller gets is whatever cmmEnd leaves there.
            cmmEnd(AutoTotalF, 1, 0, 999)
        End Function

    End Class


End Module
