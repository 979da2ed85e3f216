''' <summary>
''' Parameter set sent under the name getexec through the inherited cmmEnd. XType and four free-form
''' string parameters fill slots 2 to 6, and either ExecFunc overload returns cmmEnd's DataTable.
''' </summary>
Public Module ClassTo_E
    Public Class Cls_ExecFunc
        Inherits AToMod.ClsTo_Yot
        Public Sub New()
            Me.ProName = "getexec"
            ' Indices 0 to 6; slots 0 and 1 are not set in this class.
            ReDim m_vObj(6)
        End Sub
        Public Property XType() As String
            Set(ByVal _Val As String)
                Me.m_vObj(2) = _Val
            End Set
            Get
                Return Me.m_vObj(2)
            End Get
        End Property
        Public Property Para1() As String
            Set(ByVal _Val As String)
                Me.m_vObj(3) = _Val
            End Set
            Get
                Return Me.m_vObj(3)
            End Get
        End Property
        Public Property Para2() As String
            Set(ByVal _Val As String)
                Me.m_vObj(4) = _Val
            End Set
            Get
                Return Me.m_vObj(4)
            End Get
        End Property
        Public Property Para3() As String
            Set(ByVal _Val As String)
                Me.m_vObj(5) = _Val
            End Set
            Get
                Return Me.m_vObj(5)
            End Get
        End Property
        Public Property Para4() As String
            Set(ByVal _Val As String)
                Me.m_vObj(6) = _Val
            End Set
            Get
                Return Me.m_vObj(6)
            End Get
        End Property
        ''' <summary>
        ''' SV and DB go by reference to cmmEnd; if cnn is omitted, Nothing is passed.
        ''' </summary>
        Overloads Public Function ExecFunc(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As SqlClient.SqlConnection = Nothing) As System.Data.DataTable
            Return MyClass.cmmEnd(SV, DB, cnn)
        End Function
        ''' <summary>
        ''' Unlike the overloads in the other classes, this one takes the connection by value, so
        ''' cmmEnd cannot replace the caller's variable through it.
        ''' </summary>
        Overloads Public Function ExecFunc(ByVal cnn As SqlClient.SqlConnection) As System.Data.DataTable
            Return MyClass.cmmEnd(, , cnn)
        End Function
    End Class
End Module
