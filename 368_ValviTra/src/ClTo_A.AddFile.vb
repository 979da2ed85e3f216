' Gathers the description of one file and sends it through "addfile". Callers set the properties,
' then call AddFile with a connection. AddFile starts with cmmStar, adds one typed parameter per
' field to cmmdata, and ends with cmmEnd, the only place its DataTable result can come from. Short
' fields go out as SmallInt, Integer fields as Int and text as VarChar. Pages is the one field
' where 0 is replaced by NULL. The class closely follows the category class, and differs in its
' folder, size, page and classification fields and in holding Tier_Sequence as an Integer.
Partial Public Module ClTo_A
    Public Class Cls_AddFile : Inherits ClToMod.ClsAcNew
        'AddFile
        Private m_sOperation As String
        ''' <summary>
        ''' ToFolderID has no zero check, unlike ToID in the category class, so 0 is sent as the
        ''' value 0 and not as NULL.
        ''' </summary>
        Private m_iToFolderID As Integer
        Private m_sSubject As String
        Private m_sSuffix As String
        Private m_sTag As String
        ''' <summary>
        ''' Size is an Integer, so sizes here stop at 2,147,483,647; the temporary-file class uses
        ''' Long for its size.
        ''' </summary>
        Private m_iSize As Integer
        ''' <summary>
        ''' FileDate is kept as a String and sent unchanged as VarChar. No date conversion or
        ''' culture formatting happens in this class.
        ''' </summary>
        Private m_dFileDate As String
        Private m_sAuthor As String
        Private m_iMjID As Short
        Private m_sEmergency As String
        ''' <summary>
        ''' Quantity has no zero substitution, so 0 is sent as 0.
        ''' </summary>
        Private m_iQuantity As Short
        ''' <summary>
        ''' Pages defaults to 0, and AddFile sends 0 as NULL, so an unset page count and an explicit
        ''' 0 are sent the same way.
        ''' </summary>
        Private m_iPages As Short
        Private m_sGeogID As String
        Private m_iMode As Short
        Private m_sQZH As String
        Private m_sArchiveNo As String
        Private m_sZTC As String
        Private m_sFLH As String
        Private m_sDescription As String
        Private m_iTier As Short
        ''' <summary>
        ''' The field is Integer, like the Tier_Sequence property and its parameter.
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
            Set(ByVal myv As String)
                m_sOperation = myv
            End Set
        End Property
        Public Property ToFolderID() As Integer
            Get
                Return m_iToFolderID
            End Get
            Set(ByVal myv As Integer)
                m_iToFolderID = myv
            End Set
        End Property
        Public Property Subject() As String
            Get
                Return m_sSubject
            End Get
            Set(ByVal myv As String)
                m_sSubject = myv
            End Set
        End Property
        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal myv As String)
                m_sSuffix = myv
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
        Public Property Size() As Integer
            Get
                Return m_iSize
            End Get
            Set(ByVal Value As Integer)
                m_iSize = Value
            End Set
        End Property
        Public Property FileDate() As String
            Get
                Return m_dFileDate
            End Get
            Set(ByVal myv As String)
                m_dFileDate = myv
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
        Public Property MjID() As Short
            Get
                Return m_iMjID
            End Get
            Set(ByVal myv As Short)
                m_iMjID = myv
            End Set
        End Property
        Public Property Emergency() As String
            Get
                Return m_sEmergency
            End Get
            Set(ByVal myv As String)
                m_sEmergency = myv
            End Set
        End Property
        Public Property Quantity() As Short
            Get
                Return m_iQuantity
            End Get
            Set(ByVal myv As Short)
                m_iQuantity = myv
            End Set
        End Property
        Public Property Pages() As Short
            Get
                Return m_iPages
            End Get
            Set(ByVal myv As Short)
                m_iPages = myv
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
        Public Property ZTC() As String
            Get
                Return m_sZTC
            End Get
            Set(ByVal myv As String)
                m_sZTC = myv
            End Set
        End Property
        Public Property FLH() As String
            Get
                Return m_sFLH
            End Get
            Set(ByVal myv As String)
                m_sFLH = myv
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
        Public Property Tier() As Short
            Get
                Return m_iTier
            End Get
            Set(ByVal myv As Short)
                m_iTier = myv
            End Set
        End Property
        ''' <summary>
        ''' The property takes an Integer and stores it in an Integer field.
        ''' </summary>
        Public Property Tier_Sequence() As Integer
            Get
                Return m_iTier_Sequence
            End Get
            Set(ByVal myv As Integer)
                m_iTier_Sequence = myv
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
        Public Property Rela() As String
            Get
                Return m_sRela
            End Get
            Set(ByVal myv As String)
                m_sRela = myv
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
        ''' Every field is read when AddFile runs, so an instance can be reused by changing only the
        ''' properties that differ. Values left alone are sent again as they were.
        ''' </summary>
        Public Function AddFile(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            cmmStar(cnndata, "addfile")
            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@ToFolderID", SqlDbType.Int).Value = m_iToFolderID
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Size", SqlDbType.Int).Value = m_iSize
                .Add("@FileDate", SqlDbType.VarChar).Value = m_dFileDate
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
                .Add("@MjID", SqlDbType.SmallInt).Value = m_iMjID
                .Add("@Quantity", SqlDbType.SmallInt).Value = m_iQuantity
                .Add("@Mode", SqlDbType.SmallInt).Value = m_iMode
                ' Tier stays Short and goes out as SmallInt, while Tier_Sequence below goes out as
                ' Int. Their limits therefore differ: Tier stops at 32767 and Tier_Sequence at
                ' 2,147,483,647.
                .Add("@Tier", SqlDbType.SmallInt).Value = m_iTier
                ' The parameter is Int, like the field.
                .Add("@Tier_Sequence", SqlDbType.Int).Value = m_iTier_Sequence
                .Add("@BGQX", SqlDbType.SmallInt).Value = m_iBGQX
                .Add("@Kind", SqlDbType.SmallInt).Value = m_iKind
                .Add("@Rela", SqlDbType.VarChar).Value = m_sRela
                .Add("@State", SqlDbType.SmallInt).Value = m_iState
                ' IIf returns Object, so the parameter holds DBNull.Value when Pages is 0 and the
                ' boxed Short otherwise: Pages 12 sends 12.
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
            ' AddFile passes its own return variable to cmmEnd along with 17 and 24; nothing else
            ' assigns it.
            cmmEnd(AddFile, 17, 24)
        End Function
    End Class
End Module
