' Wraps a set of named database calls for an archive system. Each class keeps the inputs of one
' call in private fields behind properties, and one method sends them, so every property must be
' set before that method runs. Each public call method follows the same order. First the inherited
' cmmStar gets the connection and a command name, then one typed parameter per field goes onto
' cmmdata.Parameters, and last the inherited cmmEnd runs and its result is returned. Cls_FromSLWS
' only does the shared first half for its two subclasses. Several methods turn a numeric zero into
' a database null, and FilesDirInfo copies a single returned row back into its own fields.
Imports System.Data.SqlClient

Public Module ClTo_F
''' <summary>
''' Base for the two filing calls below. It holds every value they share and prepares the command,
''' but it never calls cmmEnd. The protected fromSLWS is therefore only useful as the first step of
''' a subclass method, which then adds its own parameters and finishes the call.
''' </summary>
Public Class Cls_FromSLWS
    Inherits ClToMod.ClsAcNew
#Region "5 属性私有成员速录文书返回档案用到的所有变量"
    Private m_sOperation As String

    Private m_sSubject As String

    Private m_sSuffix As String

    Private m_sTag As String

    ''' <summary>
    ''' Despite the prefix this is text, not a Date. It goes out as VarChar exactly as set, so no
    ''' parsing or culture formatting happens here, and the caller must supply the form the server
    ''' expects.
    ''' </summary>
    Private m_dFileDate As String

    Private m_sAuthor As String

    Private m_iMjID As Int16


    Private m_sEmergency As String


    ''' <summary>
    ''' Sent as SmallInt, so it is limited to the Int16 range.
    ''' </summary>
    Private m_iQuantity As Int16


    ''' <summary>
    ''' Its default of 0 is the case fromSLWS sends as a database null rather than as a number.
    ''' </summary>
    Private m_iPages As Int16



    Private m_sGeogID As String

    Private m_iMode As Int16


    Private m_sQZH As String

    Private m_sArchiveNo As String

    Private m_iBGQX As Int16

    Private m_sZTC As String

    Private m_sFLH As String

    Private m_sDescription As String
    Private m_iKind As Int16
#End Region

#Region "5 速录文书返回档案用到的所有变量的属性"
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
#End Region

 #Region "速录文书返回档案的方法"
    ''' <summary>
    ''' Runs cmmStar for the command named by Sname, then adds the nineteen parameters both
    ''' subclasses share, and stops. It leaves the command open so the caller can append its own
    ''' parameters and call cmmEnd. The callers in this module discard its return value with Call.
    ''' </summary>
    Protected Function fromSLWS(ByRef cnndata As SqlConnection, ByVal Sname As String) As DataTable


        ' This must come before the Parameters block, the order every method in this module keeps,
        ' so that the parameters land on the command prepared for Sname.
        Call cmmStar(cnndata, Sname)
        Dim ds1 As DataTable


        With cmmdata.Parameters
            ' Int16 fields go out as SmallInt; the remaining fields, Kind included, go out as
            ' VarChar.
            .Add("@MjID", SqlDbType.SmallInt).Value = m_iMjID
            .Add("@Quantity", SqlDbType.SmallInt).Value = m_iQuantity
            .Add("@Mode", SqlDbType.SmallInt).Value = m_iMode
            .Add("@BGQX", SqlDbType.SmallInt).Value = m_iBGQX
            ' Zero means the page count was never set, so it becomes a database null. For example,
            ' Pages = 0 sends NULL and Pages = 12 sends 12. IIf returns Object, which lets the two
            ' branches have different types.
            .Add("@Pages", SqlDbType.SmallInt).Value = IIf(m_iPages = 0, DBNull.Value, m_iPages)
            .Add("@Kind", SqlDbType.VarChar).Value = m_iKind
            .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
            .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
            .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
            .Add("@Tag", SqlDbType.VarChar).Value = m_sTag
            ' FileDate is a string field, so it is sent as text even though the name suggests a
            ' date.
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
        Return ds1
    End Function
#End Region

End Class

''' <summary>
''' Filing call for case archives: it adds four case-specific strings to the shared fields and runs
''' the command named "fromSLWSAJ".
''' </summary>
Public Class Cls_fromSLWSAJ
    Inherits Cls_FromSLWS

#Region "2 归档速录文书返回案件档案用到的所有变量"
    Private m_sAJLB As String

    Private m_sBGQXQC As String

    Private m_sAJND As String

    Private m_sAJLX As String
#End Region

#Region "2 归档速录文书返回案件档案用到的所有变量的属性"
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
#End Region

#Region "5 归档速录文书返回案件档案"
    ''' <summary>
    ''' Sends 23 parameters in all: fromSLWS adds the nineteen shared ones under the name
    ''' "fromSLWSAJ", and this method appends four more. cmmEnd then completes the call, and ds1 is
    ''' returned as it stands after that call.
    ''' </summary>
    Public Function fromSLWSAJ(ByRef cnndata As SqlConnection) As DataTable

        ' The name given here selects the server command. This call has to run before the With
        ' block, because the four extra parameters are added to the command it prepared.
        Call fromSLWS(cnndata, "fromSLWSAJ")
        Dim ds1 As DataTable

        With cmmdata.Parameters
            .Add("@AJLB", SqlDbType.VarChar).Value = m_sAJLB
            .Add("@BGQXQC", SqlDbType.VarChar).Value = m_sBGQXQC
            .Add("@AJND", SqlDbType.VarChar).Value = m_sAJND
            .Add("@AJLX", SqlDbType.VarChar).Value = m_sAJLX
        End With

        ' The same arguments are used by the folder variant below; the table returned is whatever
        ' cmmEnd leaves in ds1.
        cmmEnd(ds1, 12, 18)
        Return ds1
    End Function
#End Region

End Class

''' <summary>
''' Filing call for folders: it adds three folder strings to the shared fields and runs the command
''' named "fromSLWSwj".
''' </summary>
Public Class Cls_fromSLWSwj
    Inherits Cls_FromSLWS

#Region "2 归档速录文书返回文件夹用到的所有变量"
    Private m_sWJZL As String

    Private m_sWJND As String

    Private m_sWJLX As String
#End Region

#Region "2 归档速录文书返回文件夹用到的所有变量的属性"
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
#End Region

#Region "5 归档速录文书返回文件夹"
    ''' <summary>
    ''' Sends 22 parameters in all: the nineteen shared ones from fromSLWS under the name
    ''' "fromSLWSwj", then the three folder values, and finishes through cmmEnd.
    ''' </summary>
    Public Function fromSLWSwj(ByRef cnndata As SqlConnection) As DataTable

        Call fromSLWS(cnndata, "fromSLWSwj")
        Dim ds1 As DataTable

        With cmmdata.Parameters
            .Add("@WJZL", SqlDbType.VarChar).Value = m_sWJZL
            .Add("@WJND", SqlDbType.VarChar).Value = m_sWJND
            .Add("@WJLX", SqlDbType.VarChar).Value = m_sWJLX
        End With

        ' These are the same cmmEnd arguments as fromSLWSAJ, so both filing calls complete in the
        ' same way.
        cmmEnd(ds1, 12, 18)
        Return ds1
    End Function
#End Region

End Class

    ''' <summary>
    ''' Calls "FromFileTpls" with a source server name, database name and two numeric IDs, and
    ''' returns an Int32 instead of a table.
    ''' </summary>
    Public Class Cls_FromFileTpls
        Inherits ClToMod.ClsAcNew

#Region "2 获取处理系统文件模板信息时用到的所有变量"
        Private m_sFromServerName As String

        Private m_sFromDatabaseName As String


        Private m_iFromCID As Int32

        Private m_iToCID As Int32
#End Region

#Region "2 获取处理系统文件模板信息时用到的所有变量的属性"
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
#End Region

#Region "2 获取处理系统文件模板信息"
        ''' <summary>
        ''' Builds the "FromFileTpls" call from the four fields and hands Rst to cmmEnd. Rst starts
        ''' at 0 and is returned as cmmEnd leaves it.
        ''' </summary>
        Public Function FromFileTpls(ByRef cnndata As SqlConnection) As Int32
            Dim Rst As Int32


            Call cmmStar(cnndata, "FromFileTpls")

            With cmmdata.Parameters
                .Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
                .Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
                .Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
                .Add("@ToCID", SqlDbType.Int).Value = m_iToCID
            End With
            Call cmmEnd(Rst, 1, 0)
            Return Rst
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Exact-match lookup that sends a search string and a second string to the "FindPhoneNumber"
    ''' command.
    ''' </summary>
    Public Class Cls_FindPhoneNumber
        Inherits ClToMod.ClsAcNew

#Region "2 精确查找电话号码用到的所有变量"
        Private m_sFindPhoneNumber As String

        Private m_sCMc As String
#End Region

#Region "2 精确查找电话号码用到的所有变量的属性"
        Public Property FindPhoneNumber() As String
            Get

                Return m_sFindPhoneNumber
            End Get

            Set(ByVal Value As String)


                m_sFindPhoneNumber = Value

            End Set
        End Property

        Public Property CMc() As String
            Get

                Return m_sCMc
            End Get

            Set(ByVal Value As String)


                m_sCMc = Value

            End Set
        End Property
#End Region

#Region "2 精确查找电话号码"
        ''' <summary>
        ''' Named with a _Fun suffix because a VB class cannot have a property and a function both
        ''' called FindPhoneNumber. The command it runs is still named "FindPhoneNumber".
        ''' </summary>
        Public Function FindPhoneNumber_Fun(ByRef cnndata As SqlConnection) As DataTable
            Dim ds1 As DataTable

            Call cmmStar(cnndata, "FindPhoneNumber")

            With cmmdata.Parameters

                .Add("@FindPhoneNumber", SqlDbType.VarChar).Value = m_sFindPhoneNumber
                .Add("@CMc", SqlDbType.VarChar).Value = m_sCMc

            End With
            Call cmmEnd(ds1, 1, 0)
            Return ds1
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Unlike most classes here it derives from ClsAcNec, and it relies on the inherited Password
    ''' and m_sPassword members to carry its date range.
    ''' </summary>
    Public Class Cls_FindCL
        Inherits ClToMod.ClsAcNec

#Region "2 查找城令用到的所有变量"
        ''' <summary>
        ''' A Date despite the prefix. Neither date is sent as a parameter; both only reach the
        ''' server through the string FindCL builds in m_sPassword.
        ''' </summary>
        Private m_iStartDate As Date


        Private m_iEndDate As Date


        Private m_sCName As String


        ''' <summary>
        ''' This field and the three after it are Int16 values sent as SmallInt parameters of the
        ''' same names.
        ''' </summary>
        Private m_iPzed As Int16


        Private m_iPzing As Int16


        Private m_iJyed As Int16

        Private m_iJying As Int16

        Private m_iXML As Int16
#End Region

#Region "2 查找城令用到的所有变量的属性"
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
#End Region

#Region "2 查找城令"
        ''' <summary>
        ''' First folds the date range into m_sPassword, then runs the "FindCL" command with the
        ''' name and five Int16 values, and returns the table cmmEnd leaves in ds1.
        ''' </summary>
        Public Function FindCL(ByRef cnndata As SqlConnection) As DataTable
            Dim ds1 As DataTable
            ' The result is Password, then ",###", then the start date, a comma and the end date.
            ' ToShortDateString follows the current culture, so the date text depends on the
            ' machine's regional settings. This assignment comes before cmmStar, so the value is
            ' already in place when the call is prepared.
            m_sPassword = Password & ",###" & m_iStartDate.ToShortDateString & "," & m_iEndDate.ToShortDateString

            Call cmmStar(cnndata, "FindCL")

            With cmmdata.Parameters
                .Add("@CName", SqlDbType.VarChar).Value = m_sCName
                .Add("@Pzed", SqlDbType.SmallInt).Value = m_iPzed
                .Add("@Pzing", SqlDbType.SmallInt).Value = m_iPzing
                .Add("@Jyed", SqlDbType.SmallInt).Value = m_iJyed
                .Add("@Jying", SqlDbType.SmallInt).Value = m_iJying
                .Add("@XML", SqlDbType.SmallInt).Value = m_iXML
            End With
            ' The extra 999 argument appears only here and in FilesDirInfo, the two methods whose
            ' classes derive from ClsAcNec.
            cmmEnd(ds1, 1, 0, 999)
            Return ds1
        End Function
#End Region

    End Class
    ''' <summary>
    ''' Full-text search inside one folder: it sends a folder ID and a search string to the
    ''' "FindFullText" command.
    ''' </summary>
    Public Class Cls_FindFullText
        Inherits ClToMod.ClsAcNew

#Region "2 在全文中查找文字用到的所有变量"

        ''' <summary>
        ''' Int32 here and sent as Int, while Cls_FindCatalog keeps its own FolderID as Int64 and
        ''' sends it as BigInt.
        ''' </summary>
        Private m_iFolderID As Int32


        Private m_sCHR As String

#End Region

#Region "2 在全文中查找文字用到的所有变量的属性"

        Public Property FolderID() As Int32
            Get

                Return m_iFolderID
            End Get

            Set(ByVal Value As Int32)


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

#End Region

#Region "2 表结构"
        ''' <summary>
        ''' Adds the folder ID and the search string to the "FindFullText" command and returns the
        ''' table cmmEnd leaves in ds1.
        ''' </summary>
        Public Function FindFullText(ByRef cnndata As SqlConnection) As DataTable
            Dim ds1 As DataTable

            '调用第3层的程序
            Call cmmStar(cnndata, "FindFullText")

            With cmmdata.Parameters

                .Add("@FolderID", SqlDbType.Int).Value = m_iFolderID
                .Add("@CHR", SqlDbType.VarChar).Value = m_sCHR

            End With
            Call cmmEnd(ds1, 1, 0)
            Return ds1
        End Function
#End Region

    End Class
    ''' <summary>
    ''' Catalog search with many optional filters: numeric filters equal to zero become database
    ''' nulls, and every text filter is sent as it stands.
    ''' </summary>
    Public Class Cls_FindCatalog
        Inherits ClToMod.ClsAcNew

#Region "2 查找归档编目用到的所有变量"

        Private m_iIsAndOR As Int16

        Private m_iARC As Int16

        Private m_iRightCode As Integer

        Private m_sQZH As String

        Private m_sArchiveNo As String

        ''' <summary>
        ''' Stored as Int16 although its property is typed Integer, so every value set must fit in
        ''' the Int16 range.
        ''' </summary>
        Private m_iBGQX As Int16

        ''' <summary>
        ''' Int64, sent as BigInt; zero is sent as a null.
        ''' </summary>
        Private m_iFolderID As Int64

        Private m_sSubject As String

        Private m_sSuffix As String

        Private m_sTag As String

        ''' <summary>
        ''' Zero is sent as a null; any other value goes out as SmallInt.
        ''' </summary>
        Private m_iMjID As Int16

        Private m_sAuthor As String

        Private m_sGeogID As String

        Private m_sEmergency As String

        Private m_sZTC As String

        Private m_sFLH As String

        Private m_sDescription As String

        Private m_sTimeAfter As String

        Private m_sTimeBefore As String

        ''' <summary>
        ''' Five numbered pairs, OF11/OF12 through OF51/OF52, each sent unchanged under its own
        ''' parameter name.
        ''' </summary>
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


        Private m_iXML As Int16

        Private m_sStrOrder As String
#End Region
#Region "2 查找归档编目用到的所有变量的属性"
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

        Public Property RightCode() As Integer
            Get

                Return m_iRightCode
            End Get

            Set(ByVal Value As Integer)


                m_iRightCode = Value

            End Set
        End Property

        Public Property FolderID() As Int64
            Get

                Return m_iFolderID
            End Get

            Set(ByVal Value As Int64)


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
        ''' The Integer value narrows into the Int16 field, so for example 40000 cannot be stored
        ''' and the assignment raises an overflow instead of truncating.
        ''' </summary>
        Public Property BGQX() As Integer
            Get

                Return m_iBGQX
            End Get

            Set(ByVal Value As Integer)


                m_iBGQX = Value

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

            Set(ByVal Value As String)


                m_sStrOrder = Value

            End Set
        End Property
#End Region

#Region "5 查找归档编目"
        ''' <summary>
        ''' Runs the "FindCatalog" command with 33 parameters. Three numeric filters (BGQX, FolderID
        ''' and MjID) become database nulls when they are zero; all other fields are passed as set.
        ''' It returns the table cmmEnd leaves in ds1.
        ''' </summary>
        Public Function FindCatalog(ByRef cnndata As SqlConnection) As DataTable
            Dim ds1 As DataTable

            '调用第3层的程序
            Call cmmStar(cnndata, "FindCatalog")

            With cmmdata.Parameters
                .Add("@IsAndOR", SqlDbType.SmallInt).Value = m_iIsAndOR
                .Add("@ARC", SqlDbType.SmallInt).Value = m_iARC
                .Add("@RightCode", SqlDbType.Int).Value = m_iRightCode
                .Add("@TimeAfter", SqlDbType.VarChar).Value = m_sTimeAfter
                .Add("@TimeBefore", SqlDbType.VarChar).Value = m_sTimeBefore
                ' The value is turned into text, trimmed, and compared with 0, which for an Int16
                ' works the same as a plain zero test. For example, BGQX = 0 gives "0", which
                ' equals 0, so NULL is sent; BGQX = 30 gives "30", so 30 is sent through a VarChar
                ' parameter.
                .Add("@BGQX", SqlDbType.VarChar).Value = IIf(RTrim(CStr(m_iBGQX)) = 0, DBNull.Value, m_iBGQX)
                ' Zero, the default for an unset Int64, becomes NULL; any other folder ID goes out
                ' as BigInt.
                .Add("@FolderID", SqlDbType.BigInt).Value = IIf(m_iFolderID = 0, DBNull.Value, m_iFolderID)
                ' Same rule for MjID: 0 becomes NULL and, for example, 3 goes out as 3.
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

                ' The full-text filter is sent as @FT.
                .Add("@FT", SqlDbType.VarChar).Value = m_sFulltext
                .Add("@XML", SqlDbType.SmallInt).Value = m_iXML
                .Add("@StrOrder", SqlDbType.VarChar).Value = m_sStrOrder

            End With
            ' This class uses its own cmmEnd arguments, different from the other calls here.
            Call cmmEnd(ds1, 8, 29)
            Return ds1
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Sends a folder's identifying values to the "FilesDirInfo" command and, when exactly one row
    ''' comes back, refreshes its own fields from that row.
    ''' </summary>
    Public Class Cls_FilesDirInfo
        Inherits ClToMod.ClsAcNec

#Region "3 获取文件夹信息用到的所有变量"
        Private m_sOperation As String


        ''' <summary>
        ''' Sent as BigInt; FilesDirInfo may overwrite it with the returned DID.
        ''' </summary>
        Private m_iDID As Int64


        ''' <summary>
        ''' Held as Int16 but sent as TinyInt, so only values from 0 to 255 fit the parameter.
        ''' </summary>
        Private m_iSequence As Int16


        Private m_sFileDir As String = ""

        ''' <summary>
        ''' Starts as "." and is replaced by the returned Suffix after a single-row result.
        ''' </summary>
        Private m_sSuffix As String = "."

#End Region

#Region "3 获取文件夹信息用到的所有变量的属性"
        Public Property Operation() As String
            Get

                Return m_sOperation
            End Get

            Set(ByVal Value As String)


                m_sOperation = Value

            End Set
        End Property

        Public Property DID() As Int64
            Get

                Return m_iDID
            End Get

            Set(ByVal Value As Int64)


                m_iDID = Value

            End Set
        End Property

        Public Property Sequence() As Int16
            Get

                Return m_iSequence
            End Get

            Set(ByVal Value As Int16)


                m_iSequence = Value

            End Set
        End Property

        Public Property FileDir() As String
            Get

                Return m_sFileDir
            End Get

            Set(ByVal Value As String)


                m_sFileDir = Value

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
#End Region

#Region "3 获取文件夹信息"
        ''' <summary>
        ''' Sends the five fields, runs cmmEnd with the extra 999 argument, and, when the result
        ''' holds exactly one row, copies that row's values back into the fields. The table itself
        ''' is returned either way.
        ''' </summary>
        Public Function FilesDirInfo(ByRef cnndata As SqlConnection) As DataTable
            Dim ds1 As DataTable

            '调用第3层的程序
            Call cmmStar(cnndata, "FilesDirInfo")

            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
                .Add("@DID", SqlDbType.BigInt).Value = m_iDID
                ' TinyInt accepts only 0 to 255, so a Sequence outside that range cannot be sent
                ' even though the field is Int16.
                .Add("@Sequence", SqlDbType.TinyInt).Value = m_iSequence
                .Add("@FileDir", SqlDbType.VarChar).Value = m_sFileDir
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
            End With
            Call cmmEnd(ds1, 1, 0, 999)

            ' The write-back needs a non-Nothing table with exactly one row. With no rows, or with
            ' several, every field keeps the value that was sent.
            If Not (ds1 Is Nothing) Then
                If ds1.Rows.Count = 1 Then
                    With ds1.Rows(0)
                        ' Each column is converted implicitly to the field's type, so these five
                        ' columns must be non-null and in range for the assignments to succeed.
                        m_iDID = .Item("DID")
                        ' m_iCID is inherited and is never sent by this method; it is only filled
                        ' from the returned row.
                        m_iCID = .Item("CID")
                        m_iSequence = .Item("Sequence")
                        m_sSuffix = .Item("Suffix")
                        m_sFileDir = .Item("FileDir")
                    End With
                End If
            End If

            ' The table is returned whether or not the fields were updated, so callers can still
            ' read multi-row results.
            Return ds1
        End Function
#End Region

    End Class
    
End Module
