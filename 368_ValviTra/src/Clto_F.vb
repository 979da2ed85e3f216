''' <summary>
''' Packages filter and field values into SqlParameters for calls named FindCatalog, FindCL,
''' FindFullText, FromFileTpls, fromSLWSAJ and fromSLWSwj. Their properties only store values. Each
''' run method hands the connection and a name to cmmStar, adds the values to cmmdata, calls cmmEnd
''' and returns the DataTable or Integer that results. FindCatalog turns zero in BGQX, FolderID and
''' MjID into DBNull. The FromSLWS subclasses let the base method start the call and add the shared
''' parameters before appending their own and calling cmmEnd. FindCL alone changes the shared
''' ClsAcNew.m_sPassword around its call and then restores it.
''' </summary>
Public Module ClTo_F
#Region "FindCatalog"
    ''' <summary>
    ''' Collects every criterion of the catalog query in its own field with no validation, and
    ''' FindCatalog sends all 32 of them in a single call.
    ''' </summary>
    Public Class Cls_FindCatalog : Inherits ClsAcNew
        ''' <summary>
        ''' Sent unchanged as SmallInt, so 0 is passed as 0 and never replaced by DBNull.
        ''' </summary>
        Private m_iIsAndOR As Int16
        Private m_iARC As Int16
        Private m_iRightCode As Int16
        Private m_sQZH As String
        Private m_sArchiveNo As String
        ''' <summary>
        ''' Stored as Int16 although the BGQX property below is typed Integer.
        ''' </summary>
        Private m_iBGQX As Int16
        ''' <summary>
        ''' A value of 0 means no folder filter, because FindCatalog sends DBNull for it.
        ''' </summary>
        Private m_iFolderID As Integer
        Private m_sSubject As String
        Private m_sSuffix As String
        Private m_sTag As String
        ''' <summary>
        ''' Likewise 0 here is sent as DBNull rather than as a level of 0.
        ''' </summary>
        Private m_iMjID As Int16
        Private m_sAuthor As String

        Private m_sGeogID As String
        Private m_sEmergency As String
        Private m_sZTC As String
        Private m_sFLH As String
        Private m_sDescription As String
        ''' <summary>
        ''' TimeAfter and TimeBefore are plain strings passed as VarChar, with no date parsing or
        ''' check that one precedes the other.
        ''' </summary>
        Private m_sTimeAfter As String
        Private m_sTimeBefore As String
        Private m_sOF11 As String
        Private m_sOF12 As String

        Private m_sOF21 As String
        Private m_sOF22 As String
        Private m_sOF31 As String
        Private m_sOF32 As String
        Private m_sOF41 As String
        Private m_sOF42 As String
        Private m_sOF51 As String
        Private m_sOF52 As String
        Private m_sFulltext As String


        Private m_sStrOrder As String

        Private m_iXML As Int16
        Public Property IsAndOR() As Int16
            Get
                Return m_iIsAndOR
            End Get
            Set(ByVal Value As Int16)
                m_iIsAndOR = Value
            End Set
        End Property
        Public Property ARC() As Int16
            Get
                Return m_iARC
            End Get
            Set(ByVal Value As Int16)
                m_iARC = Value
            End Set
        End Property
        '1-应用程序级
        '2-中心
        '3-档案馆
        '4-全宗
        '5-立档单位
        '6-类目单位
        '7-已标引文件
        '8-未标引文件
        '9-案卷级
        Public Property RightCode() As Int16
            Get
                Return m_iRightCode
            End Get
            Set(ByVal Value As Int16)
                m_iRightCode = Value
            End Set
        End Property
        Public Property FolderID() As Integer
            Get
                Return m_iFolderID
            End Get
            Set(ByVal Value As Integer)
                m_iFolderID = Value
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
        Public Property Tag() As String
            Get
                Return m_sTag
            End Get
            Set(ByVal Value As String)
                m_sTag = Value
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
        Public Property MjID() As Int16
            Get
                Return m_iMjID
            End Get
            Set(ByVal Value As Int16)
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
        Public Property ArchiveNO() As String
            Get
                Return m_sArchiveNo
            End Get
            Set(ByVal Value As String)
                m_sArchiveNo = Value
            End Set
        End Property
        ''' <summary>
        ''' The setter narrows Integer to Int16, so a value outside -32768 to 32767 raises an
        ''' OverflowException. For example, 40000 fails, while the getter widens back without loss.
        ''' </summary>
        Public Property BGQX() As Integer
            Get
                Return m_iBGQX
            End Get
            Set(ByVal value As Integer)
                m_iBGQX = value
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
        Public Property TimeAfter() As String
            Get
                Return m_sTimeAfter
            End Get
            Set(ByVal Value As String)
                m_sTimeAfter = Value
            End Set
        End Property
        Public Property TimeBefore() As String
            Get
                Return m_sTimeBefore
            End Get
            Set(ByVal Value As String)
                m_sTimeBefore = Value
            End Set
        End Property

        Public Property OF11() As String
            Get
                Return m_sOF11
            End Get
            Set(ByVal Value As String)
                m_sOF11 = Value
            End Set
        End Property
        Public Property OF12() As String
            Get
                Return m_sOF12
            End Get
            Set(ByVal Value As String)
                m_sOF12 = Value
            End Set
        End Property
        Public Property OF21() As String
            Get
                Return m_sOF21
            End Get
            Set(ByVal Value As String)
                m_sOF21 = Value
            End Set
        End Property
        Public Property OF22() As String
            Get
                Return m_sOF22
            End Get
            Set(ByVal Value As String)
                m_sOF22 = Value
            End Set
        End Property
        Public Property OF31() As String
            Get
                Return m_sOF31
            End Get
            Set(ByVal Value As String)
                m_sOF31 = Value
            End Set
        End Property
        Public Property OF32() As String
            Get
                Return m_sOF32
            End Get
            Set(ByVal Value As String)
                m_sOF32 = Value
            End Set
        End Property
        Public Property OF41() As String
            Get
                Return m_sOF41
            End Get
            Set(ByVal Value As String)
                m_sOF41 = Value
            End Set
        End Property
        Public Property OF42() As String
            Get
                Return m_sOF42
            End Get
            Set(ByVal Value As String)
                m_sOF42 = Value
            End Set
        End Property
        Public Property OF51() As String
            Get
                Return m_sOF51
            End Get
            Set(ByVal Value As String)
                m_sOF51 = Value
            End Set
        End Property
        Public Property OF52() As String
            Get
                Return m_sOF52
            End Get
            Set(ByVal Value As String)
                m_sOF52 = Value
            End Set
        End Property
        Public Property FullText() As String
            Get
                Return m_sFulltext
            End Get
            Set(ByVal Value As String)
                m_sFulltext = Value
            End Set
        End Property

        Public Property XML() As Int16
            Get
                Return m_iXML
            End Get
            Set(ByVal Value As Int16)
                m_iXML = Value
            End Set
        End Property
        Public Property StrOrder() As String
            Get
                Return m_sStrOrder
            End Get
            Set(ByVal value As String)
                m_sStrOrder = value
            End Set
        End Property
        ''' <summary>
        ''' Binds the fields in a fixed sequence and returns the DataTable that comes back through
        ''' cmmEnd. Only BGQX, FolderID and MjID map 0 to DBNull; every other value, including
        ''' strings never set, is sent as stored.
        ''' </summary>
        Public Function FindCatalog(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Dim dta As DataTable
            Dim sName As String = "FindCatalog"
            cmmStar(cnndata, sName)
            With cmmdata.Parameters
                .Add("@IsAndOR", SqlDbType.SmallInt).Value = m_iIsAndOR
                .Add("@ARC", SqlDbType.SmallInt).Value = m_iARC
                .Add("@RightCode", SqlDbType.SmallInt).Value = m_iRightCode
                .Add("@TimeAfter", SqlDbType.VarChar).Value = m_sTimeAfter
                .Add("@TimeBefore", SqlDbType.VarChar).Value = m_sTimeBefore
                ' RTrim turns the Int16 into text, so 30 becomes "30", and the late-bound compare
                ' against 0 converts it back. Only 0 therefore maps to DBNull. IIf evaluates both
                ' branches and yields an Object, which the VarChar parameter holds.
                .Add("@BGQX", SqlDbType.VarChar).Value = IIf(RTrim(m_iBGQX) = 0, DBNull.Value, m_iBGQX)
                ' FolderID is an Integer but is declared VarChar here. 0 becomes DBNull, and any
                ' other ID, such as 15, is passed as 15.
                .Add("@FolderID", SqlDbType.VarChar).Value = IIf(m_iFolderID = 0, DBNull.Value, m_iFolderID)
                ' MjID keeps SmallInt typing, and 0 becomes DBNull.
                .Add("@MjID", SqlDbType.SmallInt).Value = IIf(m_iMjID = 0, DBNull.Value, m_iMjID)
                .Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
                .Add("@ArchiveNo", SqlDbType.VarChar).Value = m_sArchiveNo
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Tag", SqlDbType.VarChar).Value = m_sTag
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
                .Add("@Emergency", SqlDbType.VarChar).Value = m_sEmergency
                .Add("@ZTC", SqlDbType.VarChar).Value = m_sZTC
                .Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@OF11", SqlDbType.VarChar).Value = m_sOF11
                .Add("@OF12", SqlDbType.VarChar).Value = m_sOF12
                .Add("@OF21", SqlDbType.VarChar).Value = m_sOF21
                .Add("@OF22", SqlDbType.VarChar).Value = m_sOF22
                .Add("@OF31", SqlDbType.VarChar).Value = m_sOF31
                .Add("@OF32", SqlDbType.VarChar).Value = m_sOF32
                .Add("@OF41", SqlDbType.VarChar).Value = m_sOF41
                .Add("@OF42", SqlDbType.VarChar).Value = m_sOF42
                .Add("@OF51", SqlDbType.VarChar).Value = m_sOF51
                .Add("@OF52", SqlDbType.VarChar).Value = m_sOF52
                ' The FullText property feeds the parameter named @FT, not @FullText.
                .Add("@FT", SqlDbType.VarChar).Value = m_sFulltext
                .Add("@XML", SqlDbType.SmallInt).Value = m_iXML
                .Add("@StrOrder", SqlDbType.VarChar).Value = m_sStrOrder
            End With
            ' Unlike most classes in these modules, cmmEnd gets 8 and 29 here instead of 1 and 0.
            cmmEnd(dta, 8, 29)
            Return dta
        End Function
    End Class
#End Region
#Region "FindCL"
    ''' <summary>
    ''' Inherits ClsAcNec yet reads and writes the Shared field ClsAcNew.m_sPassword. The date range
    ''' is therefore carried in that field, not as a parameter on cmmdata.
    ''' </summary>
    Public Class Cls_FindCL : Inherits ClsAcNec
        ''' <summary>
        ''' Named with an i prefix but typed Date; only its short-date text is ever used.
        ''' </summary>
        Private m_iStartDate As Date
        Private m_iEndDate As Date
        Private m_sCName As String
        Private m_iPzed As Int16
        Private m_iPzing As Int16
        Private m_iJyed As Int16
        Private m_iJying As Int16
        Private m_iXML As Int16
        Public Property StartDate() As Date
            Get
                Return m_iStartDate
            End Get
            Set(ByVal Value As Date)
                m_iStartDate = Value
            End Set
        End Property
        Public Property EndDate() As Date
            Get
                Return m_iEndDate
            End Get
            Set(ByVal Value As Date)
                m_iEndDate = Value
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
        Public Property Pzed() As Int16
            Get
                Return m_iPzed
            End Get
            Set(ByVal Value As Int16)
                m_iPzed = Value
            End Set
        End Property
        Public Property Pzing() As Int16
            Get
                Return m_iPzing
            End Get
            Set(ByVal Value As Int16)
                m_iPzing = Value
            End Set
        End Property
        Public Property Jyed() As Int16
            Get
                Return m_iJyed
            End Get
            Set(ByVal Value As Int16)
                m_iJyed = Value
            End Set
        End Property
        Public Property Jying() As Int16
            Get
                Return m_iJying
            End Get
            Set(ByVal Value As Int16)
                m_iJying = Value
            End Set
        End Property

        Public Property XML() As Int16
            Get
                Return m_iXML
            End Get
            Set(ByVal Value As Int16)
                m_iXML = Value
            End Set
        End Property
        ''' <summary>
        ''' Sends CName, the four Int16 flags and XML as parameters, while the two dates travel only
        ''' inside the temporarily extended password field.
        ''' </summary>
        Public Function FindCL(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Dim dta As DataTable
            ' Keeps the current value so it can be put back once cmmEnd returns.
            Dim s As String = ClsAcNew.m_sPassword
            ' Appends a marker and both dates in the current culture's short-date format, giving
            ' the form s,###start,end. Because the field is Shared, any code reading it sees this
            ' extended text until it is restored.
            ClsAcNew.m_sPassword = s & ",###" & m_iStartDate.ToShortDateString & "," & m_iEndDate.ToShortDateString
            Dim sname As String = "FindCL"
            cmmStar(cnndata, sname)
            With cmmdata.Parameters
                .Add("@CName", SqlDbType.VarChar).Value = m_sCName
                ' Pzed, Pzing, Jyed and Jying are sent as given, and 0 is not turned into DBNull
                ' here.
                .Add("@Pzed", SqlDbType.SmallInt).Value = m_iPzed
                .Add("@Pzing", SqlDbType.SmallInt).Value = m_iPzing
                .Add("@Jyed", SqlDbType.SmallInt).Value = m_iJyed
                .Add("@Jying", SqlDbType.SmallInt).Value = m_iJying
                .Add("@XML", SqlDbType.SmallInt).Value = m_iXML
            End With
            cmmEnd(dta, 1, 0)
            ' Restores the saved value so later calls that read the field get the original text
            ' back.
            ClsAcNew.m_sPassword = s
            Return dta
        End Function
    End Class
#End Region
#Region "FindFullText"
    ''' <summary>
    ''' Sends a folder ID and the iCHR text and returns the DataTable from cmmEnd. Here a folder ID
    ''' of 0 is sent as 0, not as DBNull as in FindCatalog.
    ''' </summary>
    Public Class Cls_FindFullText : Inherits ClsAcNew
        Private m_iFolderID As Integer
        Private m_sCHR As String
        Public Property FolderID() As Integer
            Get
                Return m_iFolderID
            End Get
            Set(ByVal Value As Integer)
                m_iFolderID = Value
            End Set
        End Property
        Public Property iCHR() As String
            Get
                Return m_sCHR
            End Get
            Set(ByVal Value As String)
                m_sCHR = Value
            End Set
        End Property
        Public Function FindFullText(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Dim dta As DataTable
            Dim sName As String = "FindFullText"
            cmmStar(cnndata, sName)
            cmmdata.Parameters.Add("@FolderID", SqlDbType.Int).Value = m_iFolderID
            cmmdata.Parameters.Add("@CHR", SqlDbType.VarChar).Value = m_sCHR
            cmmEnd(dta, 1, 0)
            Return dta
        End Function
    End Class
#End Region
#Region "FromFileTpls"
    ''' <summary>
    ''' Holds a source server name, a source database name and two CID values, all four of which
    ''' FromFileTpls sends before returning cmmEnd's Integer.
    ''' </summary>
    Public Class Cls_FromFileTpls : Inherits ClsAcNew
        Private m_sFromServerName As String
        Private m_sFromDatabaseName As String
        Private m_iFromCID As Integer
        Private m_iToCID As Integer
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
        Public Function FromFileTpls(ByRef cnndata As SqlClient.SqlConnection) As Integer
            Dim iRs As Integer
            Dim sName As String = "FromFileTpls"
            cmmStar(cnndata, sName)
            With cmmdata.Parameters
                ' Server and database names are bound as VarChar parameter values, not joined into
                ' any command text in this method.
                .Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
                .Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
                .Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
                .Add("@ToCID", SqlDbType.Int).Value = m_iToCID
            End With
            cmmEnd(iRs, 1, 0)
            Return iRs
        End Function
    End Class
#End Region
#Region "FromSLWS"
    ''' <summary>
    ''' Base of Cls_fromSLWSAJ and Cls_fromSLWSwj. Its fields are the values both share, and
    ''' fromSLWS adds them to cmmdata without calling cmmEnd, so running the call is left to the
    ''' subclass.
    ''' </summary>
    Public Class Cls_FromSLWS : Inherits ClsAcNew
        Private m_sOperation As String
        Private m_sSubject As String
        Private m_sSuffix As String
        Private m_sTag As String
        Private m_dFileDate As String
        Private m_sAuthor As String
        Private m_iMjID As Int16
        Private m_sEmergency As String
        Private m_iQuantity As Int16
        Private m_iPages As Int16
        Private m_sGeogID As String
        Private m_iMode As Int16
        Private m_sQZH As String
        Private m_sArchiveNo As String
        Private m_iBGQX As Int16
        Private m_sZTC As String
        Private m_sFLH As String
        Private m_sDescription As String
        ''' <summary>
        ''' An Int16 field that fromSLWS sends under a VarChar parameter.
        ''' </summary>
        Private m_iKind As Int16

        Public Property Operation() As String
            Get
                Return m_sOperation
            End Get
            Set(ByVal Value As String)
                m_sOperation = Value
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
        Public Property MjID() As Int16
            Get
                Return m_iMjID
            End Get
            Set(ByVal Value As Int16)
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
        Public Property Quantity() As Int16
            Get
                Return m_iQuantity
            End Get
            Set(ByVal Value As Int16)
                m_iQuantity = Value
            End Set
        End Property
        Public Property Pages() As Int16
            Get
                Return m_iPages
            End Get
            Set(ByVal Value As Int16)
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
        Public Property Mode() As Int16
            Get
                Return m_iMode
            End Get
            Set(ByVal Value As Int16)
                m_iMode = Value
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
        Public Property ArchiveNO() As String
            Get
                Return m_sArchiveNo
            End Get
            Set(ByVal Value As String)
                m_sArchiveNo = Value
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
        Public Property BGQX() As Int16
            Get
                Return m_iBGQX
            End Get
            Set(ByVal Value As Int16)
                m_iBGQX = Value
            End Set
        End Property
        Public Property Kind() As Int16
            Get
                Return m_iKind
            End Get
            Set(ByVal Value As Int16)
                m_iKind = Value
            End Set
        End Property
        ''' <summary>
        ''' Takes the name from its caller, passes it to cmmStar and adds the 19 shared parameters.
        ''' It stops before cmmEnd so a subclass can append more. Both subclasses ignore its return
        ''' value and call cmmEnd themselves.
        ''' </summary>
        Protected Function fromSLWS(ByRef cnndata As SqlClient.SqlConnection, ByVal Sname As String) As DataTable
            cmmStar(cnndata, Sname)
            Dim dta As DataTable
            With cmmdata.Parameters
                .Add("@MjID", SqlDbType.SmallInt).Value = m_iMjID
                .Add("@Quantity", SqlDbType.SmallInt).Value = m_iQuantity
                .Add("@Mode", SqlDbType.SmallInt).Value = m_iMode
                ' Unlike in FindCatalog, BGQX 0 is sent as 0 here; only Pages maps 0 to DBNull.
                .Add("@BGQX", SqlDbType.SmallInt).Value = m_iBGQX
                ' A page count of 0 becomes DBNull, and any other count, such as 12, is sent as
                ' 12.
                .Add("@Pages", SqlDbType.SmallInt).Value = IIf(m_iPages = 0, DBNull.Value, m_iPages)
                ' Kind is an Int16 but goes out under VarChar typing.
                .Add("@Kind", SqlDbType.VarChar).Value = m_iKind
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Tag", SqlDbType.VarChar).Value = m_sTag
                .Add("@FileDate", SqlDbType.VarChar).Value = m_dFileDate
                .Add("@Author", SqlDbType.VarChar).Value = m_sAuthor
                .Add("@Emergency", SqlDbType.VarChar).Value = m_sEmergency
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
                .Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
                .Add("@ArchiveNo", SqlDbType.VarChar).Value = m_sArchiveNo
                .Add("@ZTC", SqlDbType.VarChar).Value = m_sZTC
                .Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            Return dta
        End Function
    End Class
#End Region
#Region "FromSLWSAJ"
    ''' <summary>
    ''' Adds four more strings to the shared parameter set and runs the call under the name
    ''' fromSLWSAJ.
    ''' </summary>
    Public Class Cls_fromSLWSAJ : Inherits Cls_FromSLWS
        Private m_sAJLB As String
        Private m_sBGQXQC As String
        Private m_sAJND As String
        Private m_sAJLX As String
        Public Property AJLB() As String
            Get
                Return m_sAJLB
            End Get
            Set(ByVal Value As String)
                m_sAJLB = Value
            End Set
        End Property
        Public Property BGQXQC() As String
            Get
                Return m_sBGQXQC
            End Get
            Set(ByVal Value As String)
                m_sBGQXQC = Value
            End Set
        End Property
        Public Property AJND() As String
            Get
                Return m_sAJND
            End Get
            Set(ByVal Value As String)
                m_sAJND = Value
            End Set
        End Property
        Public Property AJLX() As String
            Get
                Return m_sAJLX
            End Get
            Set(ByVal Value As String)
                m_sAJLX = Value
            End Set
        End Property
        ''' <summary>
        ''' The order is required: fromSLWS must start the command and add the 19 shared parameters
        ''' before these four are appended. cmmEnd runs only after all 23 are in place.
        ''' </summary>
        Public Function fromSLWSAJ(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            fromSLWS(cnndata, "fromSLWSAJ")
            Dim dta As DataTable
            With cmmdata.Parameters
                .Add("@AJLB", SqlDbType.VarChar).Value = m_sAJLB
                .Add("@BGQXQC", SqlDbType.VarChar).Value = m_sBGQXQC
                .Add("@AJND", SqlDbType.VarChar).Value = m_sAJND
                .Add("@AJLX", SqlDbType.VarChar).Value = m_sAJLX
            End With
            ' Both FromSLWS subclasses pass 12 and 18 to cmmEnd.
            cmmEnd(dta, 12, 18)
            Return dta
        End Function
    End Class
#End Region
#Region "FromSLWSwj"
    ''' <summary>
    ''' Same pattern as Cls_fromSLWSAJ, with three strings instead of four, run under the name
    ''' fromSLWSwj.
    ''' </summary>
    Public Class Cls_fromSLWSwj : Inherits Cls_FromSLWS
        Private m_sWJZL As String
        Private m_sWJND As String
        Private m_sWJLX As String
        Public Property WJZL() As String
            Get
                Return m_sWJZL
            End Get
            Set(ByVal Value As String)
                m_sWJZL = Value
            End Set
        End Property
        Public Property WJND() As String
            Get
                Return m_sWJND
            End Get
            Set(ByVal Value As String)
                m_sWJND = Value
            End Set
        End Property
        Public Property WJLX() As String
            Get
                Return m_sWJLX
            End Get
            Set(ByVal Value As String)
                m_sWJLX = Value
            End Set
        End Property
        ''' <summary>
        ''' fromSLWS is called first with this method's name and its return value is discarded. The
        ''' DataTable comes from cmmEnd once all 22 parameters are set.
        ''' </summary>
        Public Function fromSLWSwj(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            fromSLWS(cnndata, "fromSLWSwj")
            Dim dta As DataTable
            With cmmdata.Parameters
                .Add("@WJZL", SqlDbType.VarChar).Value = m_sWJZL
                .Add("@WJND", SqlDbType.VarChar).Value = m_sWJND
                .Add("@WJLX", SqlDbType.VarChar).Value = m_sWJLX
            End With
            cmmEnd(dta, 12, 18)
            Return dta
        End Function
    End Class
#End Region
End Module
