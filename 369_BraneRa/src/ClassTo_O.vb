Public Module ClassTo_O
    ''' <summary>
    ''' Wraps "opencategory": the children of the category in CID. XML uses slot 3 and StrOrder
    ''' slot 4.
    ''' </summary>
    Public Class Cls_OpenCategory
        Inherits AToMod.ClsTo_Xot
        Public Sub New()
            MyBase.New()
            ProName = "opencategory"
            ReDim m_vObj(4)
            m_vObj(3) = CStr(0)
        End Sub
        Public Function OpenCategory(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As DataTable
            OpenCategory = cmmEnd(SV, DB, cnn, 0)
        End Function
        Public Function OpenCategory(ByRef cnn As System.Data.SqlClient.SqlConnection) As DataTable
            OpenCategory = cmmEnd(Nothing, Nothing, cnn, 0)
        End Function
        Public Property XML() As Short
            Get
                Return CShort(m_vObj(3))
            End Get
            Set(ByVal Value As Short)
                m_vObj(3) = CStr(Value)
            End Set
        End Property
        Public Property StrOrder() As String
            Get
                Return m_vObj(4)
            End Get
            Set(ByVal Value As String)
                m_vObj(4) = Value
            End Set
        End Property
    End Class
End Module
