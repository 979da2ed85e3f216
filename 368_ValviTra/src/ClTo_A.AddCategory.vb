' Collects the settings for one category and sends them in a single call through "addcategory".
' Callers set the properties, then call AddCategory with a connection. AddCategory passes the
' connection and name to cmmStar, adds one typed parameter per field to cmmdata, and calls cmmEnd,
' which is the only source of the returned DataTable. Short fields go out as SmallInt, Integer as
' Int and text as VarChar. ToID is the one field with a substitution, where zero becomes NULL. The
' setters store values unchanged, so no checking happens before the call.
Partial Public Module ClTo_A
    Public Class Cls_AddCategory : Inherits ClToMod.ClsAcNew
        'AddCategory
        Private m_sOperation As String
        Private m_iIstpls As Short
        Private m_sCategorysuffix As String
        Private m_iIsrecycle As Short
        ''' <summary>
        ''' ToID is the only Integer field here. Its default of 0 also serves as "not set", because
        ''' AddCategory turns 0 into NULL.
        ''' </summary>
        Private m_iToID As Integer
        Private m_iMode As Short
        Private m_sQZH As String
        Private m_sArchiveNo As String
        Private m_iMjID As Short
        Private m_sCategoryName As String
        Private m_sAuthor As String
        Private m_sGeogID As String
        Private m_sCategoryTag As String
        Private m_iTier As Short
        ''' <summary>
        ''' Tier_Sequence is Short in this class and goes out as SmallInt, so it is limited to
        ''' -32768 through 32767. The file class keeps a field of the same name as an Integer sent
        ''' as Int.
        ''' </summary>
        Private m_iTier_Sequence As Short
        ''' <summary>
        ''' The template names and the recycle bin name are independent strings. Each is sent under
        ''' its own parameter, and none is derived from CategoryName or CategorySuffix.
        ''' </summary>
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
            Set(ByVal myv As String)
                m_sOperation = myv
            End Set
        End Property
        Public Property RptTplsName() As String
            Get
                Return m_sRptTplsName
            End Get
            Set(ByVal myv As String)
                m_sRptTplsName = myv
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal myv As String)
                m_sDescription = myv
            End Set
        End Property
        Public Property BGQX() As Short
            Get
                Return m_iBGQX
            End Get
            Set(ByVal myv As Short)
                m_iBGQX = myv
            End Set
        End Property
        Public Property Kind() As Short
            Get
                Return m_iKind
            End Get
            Set(ByVal myv As Short)
                m_iKind = myv
            End Set
        End Property
        Public Property State() As Short
            Get
                Return m_iState
            End Get
            Set(ByVal myv As Short)
                m_iState = myv
            End Set
        End Property
        ''' <summary>
        ''' Istpls and IsRecycle are Shorts sent as SmallInt, and any Short value is passed through,
        ''' not only 0 and 1.
        ''' </summary>
        Public Property Istpls() As Short
            Get
                Return m_iIstpls
            End Get
            Set(ByVal myv As Short)
                m_iIstpls = myv
            End Set
        End Property
        Public Property IsRecycle() As Short
            Get
                Return m_iIsrecycle
            End Get
            Set(ByVal myv As Short)
                m_iIsrecycle = myv
            End Set
        End Property
        Public Property CategorySuffix() As String
            Get
                Return m_sCategorysuffix
            End Get
            Set(ByVal myv As String)
                m_sCategorysuffix = myv
            End Set
        End Property
        Public Property ToID() As Integer
            Get
                Return m_iToID
            End Get
            Set(ByVal myv As Integer)
                m_iToID = myv
            End Set
        End Property
        Public Property Mode() As Short
            Get
                Return m_iMode
            End Get
            Set(ByVal myv As Short)
                m_iMode = myv
            End Set
        End Property
        Public Property QZH() As String
            Get
                Return m_sQZH
            End Get
            Set(ByVal myv As String)
                m_sQZH = myv
            End Set
        End Property
        Public Property ArchiveNO() As String
            Get
                Return m_sArchiveNo
            End Get
            Set(ByVal myv As String)
                m_sArchiveNo = myv
            End Set
        End Property
        Public Property MjID() As Short
            Get
                Return m_iMjID
            End Get
            Set(ByVal myv As Short)
                m_iMjID = myv
            End Set
        End Property
        Public Property CategoryName() As String
            Get
                Return m_sCategoryName
            End Get
            Set(ByVal myv As String)
                m_sCategoryName = myv
            End Set
        End Property
        Public Property Author() As String
            Get
                Return m_sAuthor
            End Get
            Set(ByVal myv As String)
                m_sAuthor = myv
            End Set
        End Property
        Public Property GeogID() As String
            Get
                Return m_sGeogID
            End Get
            Set(ByVal myv As String)
                m_sGeogID = myv
            End Set
        End Property
        Public Property Tier() As Short
            Get
                Return m_iTier
            End Get
            Set(ByVal myv As Short)
                m_iTier = myv
            End Set
        End Property
        Public Property TplsName() As String
            Get
                Return m_sTplsname
            End Get
            Set(ByVal myv As String)
                m_sTplsname = myv
            End Set
        End Property
        Public Property OtherfieldTplsname() As String
            Get
                Return m_sOtherFieldTplsName
            End Get
            Set(ByVal myv As String)
                m_sOtherFieldTplsName = myv
            End Set
        End Property
        Public Property FileTplsname() As String
            Get
                Return m_sFileTplsName
            End Get
            Set(ByVal myv As String)
                m_sFileTplsName = myv
            End Set
        End Property
        Public Property CategoryTplsname() As String
            Get
                Return m_sCategoryTplsName
            End Get
            Set(ByVal myv As String)
                m_sCategoryTplsName = myv
            End Set
        End Property
        Public Property RecycleBinName() As String
            Get
                Return m_sRecycleBinName
            End Get
            Set(ByVal myv As String)
                m_sRecycleBinName = myv
            End Set
        End Property
        Public Property Tier_Sequence() As Short
            Get
                Return m_iTier_Sequence
            End Get
            Set(ByVal myv As Short)
                m_iTier_Sequence = myv
            End Set
        End Property
        Public Property CategoryTag() As String
            Get
                Return m_sCategoryTag
            End Get
            Set(ByVal myv As String)
                m_sCategoryTag = myv
            End Set
        End Property
        Public Property Rela() As String
            Get
                Return m_sRela
            End Get
            Set(ByVal myv As String)
                m_sRela = myv
            End Set
        End Property
        ''' <summary>
        ''' AddCategory reads every field when it runs, so one instance can be reused: properties
        ''' changed between calls are sent with their new values, and the rest go out again as
        ''' before. The parameters are added after cmmStar and before cmmEnd, as in every method
        ''' here.
        ''' </summary>
        Public Function AddCategory(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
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
                ' IIf returns Object, so the parameter holds either DBNull.Value or the boxed
                ' Integer. ToID 0 sends NULL and ToID 15 sends 15, so an ID that really is 0
                ' cannot be sent through this class.
                .Add("@ToID", SqlDbType.Int).Value = IIf(m_iToID = 0, DBNull.Value, m_iToID)
                .Add("@Tplsname", SqlDbType.VarChar).Value = m_sTplsname
                .Add("@OtherFieldTplsName", SqlDbType.VarChar).Value = m_sOtherFieldTplsName
                .Add("@FileTplsName", SqlDbType.VarChar).Value = m_sFileTplsName
                .Add("@CategoryTplsName", SqlDbType.VarChar).Value = m_sCategoryTplsName
                .Add("@RptTplsName", SqlDbType.VarChar).Value = m_sRptTplsName
                .Add("@RecycleBinName", SqlDbType.VarChar).Value = m_sRecycleBinName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
            End With
            ' The return variable AddCategory is passed to cmmEnd along with 18 and 25. No other
            ' line assigns it, so the DataTable comes from that call alone.
            cmmEnd(AddCategory, 18, 25)
        End Function
    End Class
End Module
