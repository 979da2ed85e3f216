''' <summary>
''' Wraps a set of named server calls, one small class per call, where each constructor sets ProName
''' and each public Get method hands its work to the inherited cmmEnd. Every Get method has two
''' overloads. One passes a server name, a database name and an optional SqlConnection; the other
''' passes only a connection, with Nothing for both names. Both forward to cmmEnd with a trailing 0
''' or 1. Call inputs are kept as strings in the inherited m_vObj array, which typed properties fill
''' through CStr and read back through CShort, CInt or CLng. Classes that yield a single value read
''' it from row 0 of the returned table, so callers set the input properties first, then call the
''' Get method, then read any cached results.
''' </summary>
Public Module ClassTo_G
    ''' <summary>
    ''' Adds no slots of its own, so the call carries only what the base class already keeps in
    ''' m_vObj.
    ''' </summary>
    Public Class Cls_GetBorrow
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ' ProName is assigned after MyBase.New, so it replaces any value the base constructor
            ' may have set.
            ProName = "getborrow"
        End Sub

        Public Function GetBorrow(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As _
                                    System.Data.SqlClient.SqlConnection = Nothing) As DataTable
            ' Forwards the server name, database name and optional connection unchanged, with the
            ' trailing 0 used by every DataTable-returning class here. Whatever cmmEnd returns,
            ' including Nothing, goes straight back to the caller.
            GetBorrow = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetBorrow(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            ' Passes Nothing for both names, so only the given connection identifies where the
            ' call goes.
            GetBorrow = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
    End Class
    ''' <summary>
    ''' Keeps its two inputs in slots 3 and 4 of m_vObj and leaves slots 0 to 2 untouched.
    ''' </summary>
    Public Class Cls_GetCataData
        Inherits AToMod.ClsTo_Xot
        Public Sub New()
            MyBase.New()
            ProName = "getcatadata"
            ' ReDim without Preserve builds a new array, so anything the base constructor stored
            ' in m_vObj is dropped. The upper bound 4 gives five slots, 0 through 4, enough for
            ' XML and Para.
            ReDim m_vObj(4)
        End Sub
        ' Functions
        Public Function GetCataData(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As _
                                        System.Data.SqlClient.SqlConnection = Nothing) As DataTable
            GetCataData = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetCataData(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetCataData = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
        ' Properties
        Public Property XML() As Short
            Get
                ' Slots hold text, so the Short round-trips through CStr and CShort. For example,
                ' setting 7 stores "7" and reading gives 7 again.
                Return CShort(m_vObj(3))
            End Get
            Set(ByVal Value As Short)
                m_vObj(3) = CStr(Value)
            End Set
        End Property

        Public Property Para() As String
            Get
                Return m_vObj(4)
            End Get
            Set(ByVal Value As String)
                ' Para is stored as given, with no conversion.
                m_vObj(4) = Value
            End Set
        End Property
    End Class
    Public Class Cls_GetCatalog
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getcatalog"
        End Sub

        ' Functions
        Public Function GetCatalog(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient.SqlConnection _
                                     = Nothing) As DataTable
            ' SV and DB are ByRef in this overload, unlike the ByVal pair in GetBorrow, and are
            ' passed straight on to cmmEnd.
            GetCatalog = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetCatalog(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetCatalog = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
    End Class
    ''' <summary>
    ''' Rewrites slot 1 before each call, so the value in that slot depends on Password at call
    ''' time.
    ''' </summary>
    Public Class Cls_GetDaybook
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getdaybook"
        End Sub

        ''' <summary>
        ''' Assigns rather than appends, so slot 1 always becomes Password followed by
        ''' ",###NotMail", however many times the method runs. Suffixes never pile up across
        ''' repeated calls.
        ''' </summary>
        Private Sub cmmStart()
            m_vObj(1) = Password + ",###NotMail"
        End Sub

        ' Functions
        Public Function GetDaybook(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient. _
                                  SqlConnection = Nothing) As System.Data.DataTable
            ' cmmStart must run before cmmEnd so slot 1 already holds the suffixed value when the
            ' call is made. Both overloads keep this order.
            cmmStart()
            GetDaybook = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetDaybook(ByRef cnn As System.Data.SqlClient.SqlConnection) As System.Data.DataTable
            ' The connection-only overload needs the same cmmStart step; skipping it would leave
            ' slot 1 as it was.
            cmmStart()
            GetDaybook = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
    End Class
    Public Class Cls_GetDbName
        Inherits AToMod.ClsTo_Yot

        Public Sub New()
            MyBase.New()
            ProName = "getdbname"
            ' Upper bound 3 gives slots 0 through 3; DatabaseName uses slot 2 and ServerName uses
            ' slot 3. The ReDim also clears whatever the base constructor put there.
            ReDim m_vObj(3)
        End Sub
        ' Functions
        Public Function GetDbName(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient.SqlConnection _
                                         = Nothing) As DataTable
            GetDbName = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetDbName(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetDbName = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function

        ' Properties
        Public Property DatabaseName() As String
            Get
                Return m_vObj(2)
            End Get
            Set(ByVal Value As String)
                m_vObj(2) = Value
            End Set
        End Property

        ''' <summary>
        ''' ServerName lives in a slot and is separate from the SV argument of GetDbName, so setting
        ''' one does not change the other.
        ''' </summary>
        Public Property ServerName() As String
            Get
                Return m_vObj(3)
            End Get
            Set(ByVal Value As String)
                m_vObj(3) = Value
            End Set
        End Property
    End Class
    Public Class Cls_GetEmergency
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getemergency"
        End Sub
        ' Functions
        Public Function GetEmergency(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            ' Same forwarding shape as the other DataTable classes: no slots are set here, and the
            ' result is returned unchanged.
            GetEmergency = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetEmergency(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetEmergency = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
    End Class
    Public Class Cls_GetFile_Ext
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getfile_ext"
        End Sub

        ' Functions
        Public Function GetFile_Ext(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            ' Returns cmmEnd's table as is, using the trailing 0.
            GetFile_Ext = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetFile_Ext(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetFile_Ext = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
    End Class
    Public Class Cls_GetFile2Disk
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getfile2disk"
        End Sub
        Public Function GetFile2Disk(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As System.Data.DataTable
            ' No input properties; the call depends only on ProName and the base slots.
            GetFile2Disk = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetFile2Disk(ByRef cnn As System.Data.SqlClient.SqlConnection) As System.Data.DataTable
            GetFile2Disk = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
    End Class
    Public Class Cls_GetFileCID
        Inherits AToMod.ClsTo_Yot

        Public Sub New()
            MyBase.New()
            ProName = "getfilecid"
            ReDim m_vObj(4)
            ' Slot 2 starts as "0" so PID reads back 0 through CLng before the caller sets it.
            m_vObj(2) = CStr(0)
        End Sub
        ' Functions
        Public Function GetFileCID(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            GetFileCID = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetFileCID(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetFileCID = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
        ' Properties
        Public Property PID() As Long
            Get
                ' PID is a Long stored as text. CLng parses it back, so anything written to slot 2
                ' by other means must be numeric text.
                Return CLng(m_vObj(2))
            End Get
            Set(ByVal Value As Long)
                m_vObj(2) = CStr(Value)
            End Set
        End Property
        Public Property Para() As String
            Get
                Return m_vObj(3)
            End Get
            Set(ByVal Value As String)
                ' Para and ContS are plain strings in slots 3 and 4, passed along without
                ' conversion.
                m_vObj(3) = Value
            End Set
        End Property
        Public Property ContS() As String
            Get
                Return m_vObj(4)
            End Get
            Set(ByVal Value As String)
                m_vObj(4) = Value
            End Set
        End Property


    End Class
    Public Class Cls_GetFileContent
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getfilecontent"
            ' Five slots, 0 through 4: TableName uses 3 and ID uses 4. Neither gets a starting
            ' value, unlike the slots in Cls_GetFileCID.
            ReDim m_vObj(4)
        End Sub
        ' Functions
        Public Function GetFileContent(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As System.Data.DataTable
            GetFileContent = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetFileContent(ByRef cnn As System.Data.SqlClient.SqlConnection) As System.Data.DataTable
            GetFileContent = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
        ' Properties
        Public Property TableName() As String
            Get
                Return m_vObj(3)
            End Get
            Set(ByVal Value As String)
                m_vObj(3) = Value
            End Set
        End Property
        Public Property ID() As Short
            Get
                ' ID is a Short, so through this property it can hold only values up to 32767. The
                ' text in slot 4 is parsed back with CShort.
                Return CShort(m_vObj(4))
            End Get
            Set(ByVal Value As Short)
                m_vObj(4) = CStr(Value)
            End Set
        End Property
    End Class
    Public Class Cls_GetFileList
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getfilelist"
        End Sub
        ' Functions
        Public Function GetFileList(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient.SqlConnection = _
           Nothing) As DataTable
            ' Plain table fetch with the trailing 0 and no inputs of its own.
            GetFileList = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetFileList(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetFileList = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
    End Class
    Public Class Cls_GetFindMj
        Inherits AToMod.ClsTo_Yot

        Public Sub New()
            MyBase.New()
            ProName = "getfindmj"
        End Sub
        ' Functions
        Public Function GetFindMj(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As Integer
            ' Passes mode 1, as the other classes here do when they pull a single value from the
            ' result, apart from GetMjName.
            Dim dt As DataTable = cmmEnd(SV, DB, cnn, 1)
            ' Reads column @pw of the first row as an Integer. When dt is Nothing, the function
            ' ends without Return and yields 0, the Integer default. No row count is checked, so
            ' an empty table makes Rows(0) throw.
            If Not (dt Is Nothing) Then Return CType(dt.Rows(0).Item("@pw"), Integer)
        End Function
        Public Function GetFindMj(ByRef cnn As System.Data.SqlClient.SqlConnection) As Integer
            Dim dt As DataTable = cmmEnd(Nothing, Nothing, cnn, 1)
            If Not (dt Is Nothing) Then Return CType(dt.Rows(0).Item("@pw"), Integer)
        End Function
    End Class
    Public Class Cls_GetGoodsIn
        Inherits AToMod.ClsTo_Xot
        Public Sub New()
            MyBase.New()
            ProName = "getgoodsin"
        End Sub
        Public Function GetGoodsIn(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            ' Both GoodsIn and GoodsOut follow the plain pattern: the table from cmmEnd with mode
            ' 0 is returned unchanged.
            GetGoodsIn = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetGoodsIn(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetGoodsIn = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
    End Class
    Public Class Cls_GetGoodsOut
        Inherits AToMod.ClsTo_Xot
        Public Sub New()
            MyBase.New()
            ProName = "getgoodsout"
        End Sub
        Public Function GetGoodsOut(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            GetGoodsOut = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetGoodsOut(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetGoodsOut = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
    End Class
    Public Class Cls_GetHistory
        Inherits AToMod.ClsTo_Xot
        Public Sub New()
            MyBase.New()
            ProName = "gethistory"
        End Sub
        Public Function GetHistory(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            ' Returns the history table as given by cmmEnd; no slots are prepared here.
            GetHistory = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetHistory(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetHistory = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function

    End Class
    Public Class Cls_GetMail_Attach
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getmail_attach"
            ' Five slots, 0 through 4; Batch and Sequence use 3 and 4.
            ReDim m_vObj(4)
            ' Slots 3 and 4 start as "0", so Batch and Sequence read 0 until they are set.
            m_vObj(3) = CStr(0)
            m_vObj(4) = CStr(0)
        End Sub
        Public Function GetMail_Attach(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            GetMail_Attach = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetMail_Attach(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetMail_Attach = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
        ' Properties
        Public Property Batch() As Short
            Get
                ' Batch and Sequence are Shorts kept as text, converted with CShort on read and
                ' CStr on write.
                Return CShort(m_vObj(3))
            End Get
            Set(ByVal Value As Short)
                m_vObj(3) = CStr(Value)
            End Set
        End Property

        Public Property Sequence() As Short
            Get
                Return CShort(m_vObj(4))
            End Get
            Set(ByVal Value As Short)
                m_vObj(4) = CStr(Value)
            End Set
        End Property
    End Class
    Public Class Cls_GetMailto
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getmailto"
            ' Four slots, 0 through 3, with Batch in slot 3 preset to "0" so its getter reads 0
            ' before any assignment.
            ReDim m_vObj(3)
            m_vObj(3) = CStr(0)
        End Sub
        ' Functions
        Public Function GetMailto(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
        .SqlConnection = Nothing) As DataTable
            GetMailto = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetMailto(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetMailto = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
        ' Properties
        Public Property Batch() As Short
            Get
                Return CShort(m_vObj(3))
            End Get
            Set(ByVal Value As Short)
                m_vObj(3) = CStr(Value)
            End Set
        End Property
    End Class
    Public Class Cls_GetMjName
        Inherits AToMod.ClsTo_Zot

        Public Sub New()
            MyBase.New()
            ProName = "getmjname"
            ' Upper bound 0 leaves a single slot, index 0, which MjID uses. ReDim discards any
            ' larger array the base constructor built.
            ReDim m_vObj(0)
        End Sub
        Public Function GetMjName(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
        .SqlConnection = Nothing) As String
            ' Passes mode 0, yet still treats the result as a table that holds at least one row.
            Dim dt As DataTable = cmmEnd(SV, DB, cnn, 0)
            ' Reads column @mjname of row 0. A Nothing table falls through to the String default
            ' Nothing. With no row count check, an empty table throws on Rows(0).
            If Not (dt Is Nothing) Then Return CStr(dt.Rows(0).Item("@mjname"))
        End Function
        Public Function GetMjName(ByRef cnn As System.Data.SqlClient.SqlConnection) As String
            Dim dt As DataTable = cmmEnd(Nothing, Nothing, cnn, 0)
            If Not (dt Is Nothing) Then Return CStr(dt.Rows(0).Item("@mjname"))
        End Function
        ' Properties
        Public Property MjID() As Integer
            Get
                Return CInt(m_vObj(0))
            End Get
            Set(ByVal Value As Integer)
                m_vObj(0) = CStr(Value)
            End Set
        End Property

    End Class
    Public Class Cls_GetOrgCategory
        Inherits AToMod.ClsTo_Yot
        ''' <summary>
        ''' Version tag that cmmStart appends to Password in slot 1. It defaults to NETCS and can be
        ''' changed through Ver before calling.
        ''' </summary>
        Private m_sVer As String = "NETCS"

        Public Sub New()
            MyBase.New()
            ProName = "getorgcategory"
            ' Three slots, 0 through 2, with ID in slot 2. The ReDim runs before any call, so
            ' cmmStart can then write slot 1 safely within bounds.
            ReDim m_vObj(2)
        End Sub
        ' Functions
        Private Sub cmmStart()
            ' With Ver at its default, slot 1 becomes Password followed by ",###NETCS". If Ver is
            ' set to an empty string, the slot is left holding whatever it held before.
            If m_sVer <> "" Then
                m_vObj(1) = Password + ",###" + m_sVer
            End If
        End Sub
        Public Function GetOrgCategory(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            ' cmmStart has to run first so slot 1 carries the current Ver when cmmEnd is called;
            ' both overloads keep this order.
            cmmStart()
            GetOrgCategory = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetOrgCategory(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            cmmStart()
            GetOrgCategory = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function

        ' Properties
        Public Property ID() As Integer
            Get
                ' ID is an Integer stored as text in slot 2 and parsed back with CInt.
                Return CInt(m_vObj(2))
            End Get
            Set(ByVal Value As Integer)
                m_vObj(2) = CStr(Value)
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
    End Class
    Public Class Cls_GetOtherField
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getotherfield"
            ' Four slots, 0 through 3, with Sequence in slot 3. It has no starting value, unlike
            ' the Sequence slot in Cls_GetPapers.
            ReDim m_vObj(3)
        End Sub
        ' Functions
        Public Function GetOtherField(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            GetOtherField = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetOtherField(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetOtherField = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
        ' Properties
        Public Property Sequence() As Short
            Get
                Return CShort(m_vObj(3))
            End Get
            Set(ByVal Value As Short)
                m_vObj(3) = CStr(Value)
            End Set
        End Property
    End Class
    Public Class Cls_GetPapers
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getpapers"
            ' Four slots with Sequence in slot 3, preset to "0" so the getter reads 0 before it is
            ' assigned.
            ReDim m_vObj(3)
            m_vObj(3) = CStr(0)
        End Sub
        Public Function GetPapers(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            GetPapers = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetPapers(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetPapers = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
        ' Properties
        Public Property Sequence() As Short
            Get
                Return CShort(m_vObj(3))
            End Get
            Set(ByVal Value As Short)
                m_vObj(3) = CStr(Value)
            End Set
        End Property
    End Class
    Public Class Cls_GetPath
        Inherits AToMod.ClsTo_Zot

        Public Sub New()
            MyBase.New()
            ProName = "getpath"
            ' One slot, index 0, used by CID.
            ReDim m_vObj(0)
        End Sub
        ' Functions
        Public Function GetPath(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient.SqlConnection = _
           Nothing) As String
            ' Mode 1 result; the path is taken from column @path of the first row.
            Dim dt As DataTable = cmmEnd(SV, DB, cnn, 1)
            ' Guards against both a Nothing table and an empty one, so either case returns
            ' Nothing, the String default, instead of throwing.
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then _
            GetPath = CStr(dt.Rows(0).Item("@path"))
        End Function
        Public Function GetPath(ByRef cnn As System.Data.SqlClient.SqlConnection) As String
            Dim dt As DataTable = cmmEnd(Nothing, Nothing, cnn, 1)
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then _
            GetPath = CStr(dt.Rows(0).Item("@path"))
        End Function
        ' Properties
        Public Property CID() As Integer
            Get
                Return CInt(m_vObj(0))
            End Get
            Set(ByVal Value As Integer)
                m_vObj(0) = CStr(Value)
            End Set
        End Property
    End Class
    Public Class Cls_GetProp
        Inherits AToMod.ClsTo_Zot

        Public Sub New()
            MyBase.New()
            ProName = "getprop"
            ' Two slots: CID at index 0 and Para at index 1.
            ReDim m_vObj(1)
        End Sub
        ' Functions
        Public Function GetProp(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As _
            System.Data.SqlClient.SqlConnection = Nothing) As String
            Dim dt As DataTable = cmmEnd(SV, DB, cnn, 1)
            ' Same guard as GetPath: the @prop value is read only when a table with at least one
            ' row came back; otherwise the result is Nothing.
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then _
                GetProp = CStr(dt.Rows(0).Item("@prop"))
        End Function
        Public Function GetProp(ByRef cnn As System.Data.SqlClient.SqlConnection) As String
            Dim dt As DataTable = cmmEnd(Nothing, Nothing, cnn, 1)
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then _
                GetProp = CStr(dt.Rows(0).Item("@prop"))
        End Function
        ' Properties
        Public Property CID() As Integer
            Get
                Return CInt(m_vObj(0))
            End Get
            Set(ByVal Value As Integer)
                m_vObj(0) = CStr(Value)
            End Set
        End Property
        Public Property Para() As Short
            Get
                ' Para is a Short here, stored as text and converted with CShort, even though Para
                ' is a String in other classes of this module.
                Return CShort(m_vObj(1))
            End Get
            Set(ByVal Value As Short)
                m_vObj(1) = CStr(Value)
            End Set
        End Property


    End Class
    ''' <summary>
    ''' Fetches a rights code and an owner id for the item whose ID is in slot 2 and caches both.
    ''' The Can properties then derive permission flags from them, comparing the owner with
    ''' OperationUid.
    ''' </summary>
    Public Class Cls_GetRight
        Inherits AToMod.ClsTo_Yot

        Public Sub New()
            MyBase.New()
            ProName = "getright"
            ' Three slots, 0 through 2, with ID in slot 2.
            ReDim m_vObj(2)
        End Sub
        ' Functions
        Public Function GetRight(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As Integer
            ' Mode 1 result; both values come from row 0, read by column name.
            Dim dt As DataTable = cmmEnd(SV, DB, cnn, 1)
            ' Returns -1, the Integer value of True, when a table came back. A Nothing table
            ' returns 0 and leaves the RightCode and Owner cached by an earlier call untouched. No
            ' row count check is made, so an empty table throws.
            If Not (dt Is Nothing) Then
                m_iRightCode = CInt(dt.Rows(0).Item("@RightCode"))
                m_iOwner = CInt(dt.Rows(0).Item("@Owner"))
                ' The return value only reports that the fields were filled; callers read the
                ' rights through the properties below.
                Return -1
            End If
        End Function
        Public Function GetRight(ByRef cnn As System.Data.SqlClient.SqlConnection) As Integer
            Dim dt As DataTable = cmmEnd(Nothing, Nothing, cnn, 1)
            If Not (dt Is Nothing) Then
                m_iRightCode = CInt(dt.Rows(0).Item("@RightCode"))
                m_iOwner = CInt(dt.Rows(0).Item("@Owner"))
                Return -1
            End If
        End Function
        ' Properties
        Public Property ID() As Integer
            Get
                Return CInt(m_vObj(2))
            End Get
            Set(ByVal Value As Integer)
                m_vObj(2) = CStr(Value)
            End Set
        End Property
        ''' <summary>
        ''' Integer field defaults to 0, so before the first successful GetRight every Can property
        ''' returns False, since each one tests bits of this value.
        ''' </summary>
        Private m_iRightCode As Integer
        Public ReadOnly Property RightCode() As Integer
            Get
                Return m_iRightCode
            End Get
        End Property
        Private m_iOwner As Integer
        Public ReadOnly Property Owner() As Integer
            Get
                Return m_iOwner
            End Get
        End Property
        Public ReadOnly Property CanWrite() As Boolean
            Get
                ' CInt of the Boolean owner test is -1, with all bits set, when Owner equals
                ' OperationUid, and 0 otherwise. The first term therefore keeps the w bit only for
                ' the owner, while the aw bit grants write for anyone. If the owner matches and
                ' RightCode has the w bit, RightCode And w And -1 is nonzero and CBool gives True.
                ' If the owner differs, that term is 0 and only aw can make the result True.
                Return CBool((m_iRightCode And CInt(bit.w) And CInt((m_iOwner = OperationUid))) _
                                 Or (m_iRightCode And CInt(bit.aw)))
            End Get
        End Property
        Public ReadOnly Property CanReadFile() As Boolean
            Get
                ' Same owner mask as CanWrite: the r bit counts only for the owner, and the ar bit
                ' counts for anyone.
                Return CBool((m_iRightCode And CInt(bit.r) And CInt((m_iOwner = OperationUid))) Or (m_iRightCode And CInt(bit.ar)))
            End Get
        End Property
        Public ReadOnly Property CanNewFile() As Boolean
            Get
                ' Same pattern for creating files: new for the owner, anew for anyone. The
                ' bracketed name is needed because New is a keyword.
                Return CBool((m_iRightCode And CInt(bit.[new]) And CInt((m_iOwner = OperationUid))) _
                                 Or (m_iRightCode And CInt(bit.anew)))
            End Get
        End Property
        Public ReadOnly Property CanReadCatalog() As Boolean
            Get
                ' Same pattern for catalog reads: c for the owner, ac for anyone.
                Return CBool((m_iRightCode And CInt(bit.c) And CInt((m_iOwner = OperationUid))) Or (m_iRightCode And CInt(bit.ac)))
            End Get
        End Property
        Public ReadOnly Property CanBorrow() As Boolean
            Get
                ' No owner term here; only the brow bit is tested.
                Return CBool(m_iRightCode And CInt(bit.brow))
            End Get
        End Property
        Public ReadOnly Property CanOtherFieldRead() As Boolean
            Get
                ' CInt(CanOtherFieldWrite) is -1 when write is allowed, and Or with -1 makes the
                ' whole value nonzero. Write permission therefore always implies read permission.
                Return CBool((m_iRightCode And CInt(bit.ORead)) Or CInt(CanOtherFieldWrite))
            End Get
        End Property
        Public ReadOnly Property CanOtherFieldWrite() As Boolean
            Get
                ' Tests only the OWrite bit, with no owner check.
                Return CBool(m_iRightCode And CInt(bit.OWrite))
            End Get
        End Property
    End Class
    Public Class Cls_GetRpt
        Inherits AToMod.ClsTo_Xot

        Public Sub New()
            MyBase.New()
            ProName = "getrpt"
            ' Five slots, 0 through 4: IDx, an Integer, uses 3 and Tag, a String, uses 4.
            ReDim m_vObj(4)
        End Sub
        ' Functions
        Public Function GetRpt(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            GetRpt = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetRpt(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetRpt = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
        ' Properties
        Public Property IDx() As Integer
            Get
                Return CInt(m_vObj(3))
            End Get
            Set(ByVal Value As Integer)
                m_vObj(3) = CStr(Value)
            End Set
        End Property
        Public Property Tag() As String
            Get
                Return m_vObj(4)
            End Get
            Set(ByVal Value As String)
                m_vObj(4) = Value
            End Set
        End Property
    End Class
    Public Class Cls_GetServers
        Inherits AToMod.ClsTo_Yot

        Public Sub New()
            MyBase.New()
            ProName = "getservers"
            ' Three slots, with LocalServerName in slot 2. It is separate from the SV argument of
            ' GetServers.
            ReDim m_vObj(2)
        End Sub
        ' Functions
        Public Function GetServers(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            GetServers = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetServers(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetServers = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
        ' Properties
        Public Property LocalServerName() As String
            Get
                Return m_vObj(2)
            End Get
            Set(ByVal Value As String)
                m_vObj(2) = Value
            End Set
        End Property
    End Class
    Public Class Cls_GetSysPara
        Inherits AToMod.ClsTo_Yot

        Public Sub New()
            MyBase.New()
            ProName = "getsyspara"
            ' Four slots: sysPara, the input, in slot 2 and sysValue, the result, in slot 3.
            ReDim m_vObj(3)
        End Sub
        ' Functions
        Public Function GetSysPara(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As String
            ' The result is the first column of row 0, read by position rather than by name.
            Dim dt As DataTable = cmmEnd(SV, DB, cnn, 1)
            If Not (dt Is Nothing) Then
                ' The value is written into slot 3 before returning, so sysValue reads the same
                ' string afterwards. A Nothing table leaves slot 3 unchanged and returns Nothing.
                ' No row count is checked, so an empty table throws.
                m_vObj(3) = CStr(dt.Rows(0).Item(0))
                Return m_vObj(3)
            End If
        End Function
        Public Function GetSysPara(ByRef cnn As System.Data.SqlClient.SqlConnection) As String
            Dim dt As DataTable = cmmEnd(Nothing, Nothing, cnn, 1)
            If Not (dt Is Nothing) Then
                m_vObj(3) = CStr(dt.Rows(0).Item(0))
                Return m_vObj(3)
            End If
        End Function

        ' Properties
        Public Property sysPara() As String
            Get
                Return m_vObj(2)
            End Get
            Set(ByVal Value As String)
                m_vObj(2) = Value
            End Set
        End Property
        Public Property sysValue() As String
            Get
                Return m_vObj(3)
            End Get
            Set(ByVal Value As String)
                m_vObj(3) = Value
            End Set
        End Property
    End Class
    Public Class Cls_GetQuatatix_sys
        Inherits AToMod.ClsTo_Zot

        Public Sub New()
            MyBase.New()
            ' ProName here is "getsloa_sys", not formed from the class name as in the sibling
            ' classes; search for that string when tracing this class.
            ProName = "getsloa_sys"
        End Sub
        ' Functions
        Public Function GetQuatatix_sys(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            ' Plain table fetch with mode 0 and no slots prepared in this class.
            GetQuatatix_sys = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetQuatatix_sys(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            GetQuatatix_sys = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function

    End Class
    Public Class Cls_GetUserName
        Inherits AToMod.ClsTo_Zot

        Public Sub New()
            MyBase.New()
            ProName = "getusername"
            ' One slot, index 0, used by OperationUid as this call's input.
            ReDim m_vObj(0)
        End Sub
        ' Functions
        Public Function GetUserName(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As Integer
            ' Mode 1 result; both name columns are read from row 0.
            Dim dt As DataTable = cmmEnd(SV, DB, cnn, 1)
            ' Returns -1 once a table came back and both names are cached. On Nothing it returns 0
            ' and keeps any names from an earlier call. No row count check is made, so an empty
            ' table throws.
            If Not (dt Is Nothing) Then
                m_sUserName = CStr(dt.Rows(0).Item("@UserName"))
                m_sUserCName = CStr(dt.Rows(0).Item("@UserCName"))

                Return -1
            End If
        End Function
        Public Function GetUserName(ByRef cnn As System.Data.SqlClient.SqlConnection) As Integer
            Dim dt As DataTable = cmmEnd(Nothing, Nothing, cnn, 1)
            If Not (dt Is Nothing) Then
                m_sUserName = CStr(dt.Rows(0).Item("@UserName"))
                m_sUserCName = CStr(dt.Rows(0).Item("@UserCName"))

                Return -1
            End If
        End Function
        ' Properties
        Public Property OperationUid() As Integer
            Get
                ' OperationUid is an Integer held as text in slot 0 and parsed back with CInt.
                Return CInt(m_vObj(0))
            End Get
            Set(ByVal Value As Integer)
                m_vObj(0) = CStr(Value)
            End Set
        End Property
        ''' <summary>
        ''' Stays Nothing until GetUserName succeeds, and likewise for m_sUserCName.
        ''' </summary>
        Private m_sUserName As String
        Public ReadOnly Property UserName() As String
            Get
                Return m_sUserName
            End Get
        End Property
        Private m_sUserCName As String
        Public ReadOnly Property UserCName() As String
            Get
                Return m_sUserCName
            End Get
        End Property
    End Class
    Public Class Cls_GetUserScript
        Inherits AToMod.ClsTo_Yot

        Public Sub New()
            MyBase.New()
            ProName = "getuserscript"
        End Sub
        ' Functions
        Public Function GetUserScript(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As System.Data.DataTable
            ' Plain table fetch with mode 0; this class sets no slots of its own and does not
            ' resize m_vObj.
            GetUserScript = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function GetUserScript(ByRef cnn As System.Data.SqlClient.SqlConnection) As System.Data.DataTable
            GetUserScript = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function

    End Class
End Module
