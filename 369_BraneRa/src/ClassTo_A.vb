' Wraps server calls as parameter objects. Each class names a routine in ProName, sizes the
' inherited m_vObj array, and exposes typed properties that each read and write one fixed slot of
' that array as text. Callers set the properties, then call the class's method, which passes the
' server name, database name and optional connection to the inherited cmmEnd and returns its
' DataTable. Classes built on ClsTo_Yot fill slots from index 2 up, and the one built on ClsTo_Xot
' fills them from index 3 up; the lower slots are not set in this file. Numbers and dates are
' stored as strings and parsed back on each read.
Imports System.Data.SqlClient
Public Module ClassTo_A
    ''' <summary>
    ''' Parameter set sent under the name addfile. Slots 2 to 26 each belong to exactly one
    ''' property, so a new property needs a larger ReDim below and the next free index.
    ''' </summary>
    Public Class Cls_AddFile
        Inherits AToMod.ClsTo_Yot
        Public Sub New()
            Me.ProName = "addfile"
            ' ReDim (26) creates 27 elements, indices 0 to 26, so the highest index used, by FLH,
            ' fits. Without Preserve it replaces any array the base constructor made and drops its
            ' contents.
            ReDim m_vObj(26)
        End Sub
        Public Property Operation() As String
            Set(ByVal value As String)
                Me.m_vObj(2) = value
            End Set
            Get
                Return Me.m_vObj(2)
            End Get
        End Property
        ''' <summary>
        ''' The Int16 is stored as its decimal text, so 3 becomes "3", and the getter converts it
        ''' back. A slot whose text is not a whole number in Int16 range makes the getter throw.
        ''' </summary>
        Public Property Mode() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(3) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(3), Int16)
            End Get
        End Property
        Public Property QZH() As String
            Set(ByVal value As String)
                Me.m_vObj(4) = value
            End Set
            Get
                Return Me.m_vObj(4)
            End Get
        End Property
        Public Property ArchiveNo() As String
            Set(ByVal value As String)
                Me.m_vObj(5) = value
            End Set
            Get
                Return Me.m_vObj(5)
            End Get
        End Property
        Public Property MjID() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(6) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(6), Int16)
            End Get
        End Property
        Public Property GeogID() As String
            Set(ByVal value As String)
                Me.m_vObj(7) = value
            End Set
            Get
                Return Me.m_vObj(7)
            End Get
        End Property
        Public Property Tier() As Int32
            Set(ByVal value As Int32)
                Me.m_vObj(8) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(8), Int32)
            End Get
        End Property
        Public Property Tier_Sequence() As Int32
            Set(ByVal value As Int32)
                Me.m_vObj(9) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(9), Int32)
            End Get
        End Property
        Public Property Description() As String
            Set(ByVal value As String)
                Me.m_vObj(10) = value
            End Set
            Get
                Return Me.m_vObj(10)
            End Get
        End Property
        Public Property Author() As String
            Set(ByVal value As String)
                Me.m_vObj(11) = value
            End Set
            Get
                Return Me.m_vObj(11)
            End Get
        End Property
        Public Property BGQX() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(12) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(12), Int16)
            End Get
        End Property
        Public Property Kind() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(13) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(13), Int16)
            End Get
        End Property
        Public Property Rela() As String
            Set(ByVal value As String)
                Me.m_vObj(14) = value
            End Set
            Get
                Return Me.m_vObj(14)
            End Get
        End Property
        Public Property State() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(15) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(15), Int16)
            End Get
        End Property
        Public Property Tag() As String
            Set(ByVal value As String)
                Me.m_vObj(16) = value
            End Set
            Get
                Return Me.m_vObj(16)
            End Get
        End Property
        Public Property ToFolderID() As Int32
            Set(ByVal value As Int32)
                Me.m_vObj(17) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(17), Int32)
            End Get
        End Property
        Public Property Subject() As String
            Set(ByVal value As String)
                Me.m_vObj(18) = value
            End Set
            Get
                Return Me.m_vObj(18)
            End Get
        End Property
        Public Property Suffix() As String
            Set(ByVal value As String)
                Me.m_vObj(19) = value
            End Set
            Get
                Return Me.m_vObj(19)
            End Get
        End Property
        Public Property Size() As Int32
            Set(ByVal value As Int32)
                Me.m_vObj(20) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(20), Int32)
            End Get
        End Property
        ''' <summary>
        ''' The date goes through VB's culture-dependent string conversion, so the stored text
        ''' follows the current culture and carries no fraction of a second. Reading it back under
        ''' another culture can fail or give a different date.
        ''' </summary>
        Public Property FileDate() As DateTime
            Set(ByVal value As DateTime)
                Me.m_vObj(21) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(21), DateTime)
            End Get
        End Property
        Public Property Emergency() As String
            Set(ByVal value As String)
                Me.m_vObj(22) = value
            End Set
            Get
                Return Me.m_vObj(22)
            End Get
        End Property
        Public Property Quantity() As Int32
            Set(ByVal value As Int32)
                Me.m_vObj(23) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(23), Int32)
            End Get
        End Property
        Public Property Pages() As Int32
            Set(ByVal value As Int32)
                Me.m_vObj(24) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(24), Int32)
            End Get
        End Property
        Public Property ZTC() As String
            Set(ByVal value As String)
                Me.m_vObj(25) = value
            End Set
            Get
                Return Me.m_vObj(25)
            End Get
        End Property
        Public Property FLH() As String
            Set(ByVal value As String)
                Me.m_vObj(26) = value
            End Set
            Get
                Return Me.m_vObj(26)
            End Get
        End Property

        ''' <summary>
        ''' SV and DB go by reference straight to cmmEnd together with cnn. MyClass binds the call
        ''' to the cmmEnd this class has, even if a further subclass overrides it.
        ''' </summary>
        Overloads Public Function AddFile(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As SqlConnection = Nothing) As System.Data.DataTable
            Return MyClass.cmmEnd(SV, DB, cnn)
        End Function
        ''' <summary>
        ''' Leaves the first two cmmEnd arguments out, so the base method's defaults for them apply
        ''' and only the given connection is supplied.
        ''' </summary>
        Overloads Public Function AddFile(ByRef cnn As SqlConnection) As System.Data.DataTable
            Return MyClass.cmmEnd(, , cnn)
        End Function
    End Class
    ''' <summary>
    ''' Smaller parameter set sent under the name addfile_ext. It is built on ClsTo_Xot, so its
    ''' first property uses slot 3 rather than 2.
    ''' </summary>
    Public Class Cls_AddFile_Ext
        Inherits AToMod.ClsTo_Xot
        Public Sub New()
            Me.ProName = "addfile_ext"
            ' Indices 0 to 6; Subject, Suffix, Size and FileDate occupy 3 to 6.
            ReDim m_vObj(6)
        End Sub
        Public Property Subject() As String
            Set(ByVal _Val As String)
                Me.m_vObj(3) = _Val
            End Set
            Get
                Return Me.m_vObj(3)
            End Get
        End Property
        Public Property Suffix() As String
            Set(ByVal _Val As String)
                Me.m_vObj(4) = _Val
            End Set
            Get
                Return Me.m_vObj(4)
            End Get
        End Property
        ''' <summary>
        ''' Integer is Int32, the same type as Size in Cls_AddFile, though the value is kept in a
        ''' different slot here.
        ''' </summary>
        Public Property Size() As Integer
            Set(ByVal _Val As Integer)
                Me.m_vObj(5) = CType(_Val, String)
            End Set
            Get
                Return CType(Me.m_vObj(5), Integer)
            End Get
        End Property
        Public Property FileDate() As DateTime
            Set(ByVal _Val As DateTime)
                Me.m_vObj(6) = CType(_Val, String)
            End Set
            Get
                Return CType(Me.m_vObj(6), DateTime)
            End Get
        End Property
        Overloads Public Function AddFile_Ext(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As SqlConnection = Nothing) As System.Data.DataTable
            Return MyClass.cmmEnd(SV, DB, cnn)
        End Function
        Overloads Public Function AddFile_Ext(ByRef cnn As SqlConnection) As System.Data.DataTable
            Return MyClass.cmmEnd(, , cnn)
        End Function
    End Class
    ''' <summary>
    ''' Parameter set sent under the name addfiletemp. ID and Size are Int64, so values beyond the
    ''' Int32 range survive the round trip through text.
    ''' </summary>
    Public Class Cls_AddFileTemp
        Inherits AToMod.ClsTo_Yot
        Public Sub New()
            Me.ProName = "addfiletemp"
            ReDim m_vObj(6)
        End Sub
        Public Property ID() As Int64
            Set(ByVal value As Int64)
                Me.m_vObj(2) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(2), Int64)
            End Get
        End Property
        Public Property Size() As Int64
            Set(ByVal value As Int64)
                Me.m_vObj(3) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(3), Int64)
            End Get
        End Property
        Public Property Suffix() As String
            Set(ByVal value As String)
                Me.m_vObj(4) = value
            End Set
            Get
                Return Me.m_vObj(4)
            End Get
        End Property
        ''' <summary>
        ''' Batch is Int16, so any value above 32767 cannot be assigned.
        ''' </summary>
        Public Property Batch() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(5) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(5), Int16)
            End Get
        End Property
        Public Property Temp() As String
            Set(ByVal value As String)
                Me.m_vObj(6) = value
            End Set
            Get
                Return Me.m_vObj(6)
            End Get
        End Property
        ''' <summary>
        ''' Same forwarding as AddFile: SV and DB go by reference to cmmEnd along with the optional
        ''' connection.
        ''' </summary>
        Overloads Public Function AddFileTemp(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As SqlConnection = Nothing) As System.Data.DataTable
            Return MyClass.cmmEnd(SV, DB, cnn)
        End Function
        ''' <summary>
        ''' The first two cmmEnd arguments are omitted, so the base defaults apply.
        ''' </summary>
        Overloads Public Function AddFileTemp(ByRef cnn As SqlConnection) As System.Data.DataTable
            Return MyClass.cmmEnd(, , cnn)
        End Function
    End Class
    ''' <summary>
    ''' Unlike the other classes, the constructor sets no ProName. Each query method assigns it just
    ''' before calling cmmEnd, so one instance with the same property values can run both allfind
    ''' and allfindx.
    ''' </summary>
    Public Class Cls_AllFind
        Inherits AToMod.ClsTo_Yot
        Public Sub New()
            ' Slots 2 to 10 hold the nine search properties.
            ReDim m_vObj(10)
        End Sub
        Public Property KeyX() As String
            Set(ByVal value As String)
                Me.m_vObj(2) = value
            End Set
            Get
                Return Me.m_vObj(2)
            End Get
        End Property
        Public Property T1() As String
            Set(ByVal value As String)
                Me.m_vObj(3) = value
            End Set
            Get
                Return Me.m_vObj(3)
            End Get
        End Property
        Public Property T2() As String
            Set(ByVal value As String)
                Me.m_vObj(4) = value
            End Set
            Get
                Return Me.m_vObj(4)
            End Get
        End Property
        Public Property FullText() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(5) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(5), Int16)
            End Get
        End Property
        Public Property OtherField() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(6) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(6), Int16)
            End Get
        End Property
        Public Property Category() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(7) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(7), Int16)
            End Get
        End Property
        Public Property Catalog() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(8) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(8), Int16)
            End Get
        End Property
        Public Property XML() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(9) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(9), Int16)
            End Get
        End Property
        Public Property StrOrder() As String
            Set(ByVal value As String)
                Me.m_vObj(10) = value
            End Set
            Get
                Return Me.m_vObj(10)
            End Get
        End Property
        ''' <summary>
        ''' ProName is set here rather than in the constructor, so the name in effect is that of
        ''' whichever method ran last, and it keeps that value after the call.
        ''' </summary>
        Overloads Public Function AllFind(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As SqlConnection = Nothing) As System.Data.DataTable
            Me.ProName = "allfind"
            Return MyClass.cmmEnd(SV, DB, cnn)
        End Function
        Overloads Public Function AllFind(ByRef cnn As SqlConnection) As System.Data.DataTable
            Me.ProName = "allfind"
            Return MyClass.cmmEnd(, , cnn)
        End Function
        ''' <summary>
        ''' Same parameters as AllFind, sent under the name allfindx.
        ''' </summary>
        Overloads Public Function AllFindX(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As SqlConnection = Nothing) As System.Data.DataTable
            Me.ProName = "allfindx"
            Return MyClass.cmmEnd(SV, DB, cnn)
        End Function
        Overloads Public Function AllFindX(ByRef cnn As SqlConnection) As System.Data.DataTable
            Me.ProName = "allfindx"
            Return MyClass.cmmEnd(, , cnn)
        End Function
    End Class
End Module
