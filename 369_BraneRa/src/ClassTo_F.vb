''' <summary>
''' Sends its parameters under the name filesdirinfo through the inherited cmmEnd. When the result
''' is a single row, it copies DID, CID, Sequence, Suffix and FileDir back into the instance, so the
''' properties reflect the server's values. Operation, DID, Sequence, Suffix and FileDir fill slots
''' 3 to 7. Resh also writes CID into slot 2, which no property here exposes.
''' </summary>
Public Module ClassTo_F
    Public Class Cls_FilesDirInfo
        Inherits AToMod.ClsTo_Xot
        Public Sub New()
            Me.ProName = "filesdirinfo"
            ReDim m_vObj(7)
        End Sub
        Public Property Operation() As String
            Set(ByVal value As String)
                Me.m_vObj(3) = value
            End Set
            Get
                Return Me.m_vObj(3)
            End Get
        End Property
        Public Property DID() As Int32
            Set(ByVal value As Int32)
                Me.m_vObj(4) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(4), Int32)
            End Get
        End Property
        Public Property Sequence() As Int16
            Set(ByVal value As Int16)
                Me.m_vObj(5) = CType(value, String)
            End Set
            Get
                Return CType(Me.m_vObj(5), Int16)
            End Get
        End Property
        Public Property Suffix() As String
            Set(ByVal value As String)
                Me.m_vObj(6) = value
            End Set
            Get
                Return Me.m_vObj(6)
            End Get
        End Property
        Public Property FileDir() As String
            Set(ByVal value As String)
                Me.m_vObj(7) = value
            End Set
            Get
                Return Me.m_vObj(7)
            End Get
        End Property
        ''' <summary>
        ''' Acts only on exactly one row; Nothing, zero rows or several rows leave every slot
        ''' unchanged. Each column must exist and be non-null, since converting DBNull to String
        ''' throws.
        ''' </summary>
        Private Sub Resh(ByVal FilesDirInfo As DataTable)
            If FilesDirInfo IsNot Nothing AndAlso FilesDirInfo.Rows.Count = 1 Then
                With FilesDirInfo.Rows(0)
                    Me.m_vObj(4) = CType(.Item("DID"), String)
                    Me.m_vObj(2) = CType(.Item("CID"), String)
                    Me.m_vObj(5) = CType(.Item("Sequence"), String)
                    Me.m_vObj(6) = CType(.Item("Suffix"), String)
                    Me.m_vObj(7) = CType(.Item("FileDir"), String)
                End With
            End If
        End Sub
        ''' <summary>
        ''' Resh runs before the table is returned, so the properties are already refreshed when the
        ''' caller reads them.
        ''' </summary>
        Overloads Public Function FilesDirInfo(ByVal SV As String, ByVal DB As String, Optional ByVal cnn As SqlClient.SqlConnection = Nothing) As System.Data.DataTable
            Dim ObjTable As DataTable = MyClass.cmmEnd(SV, DB, cnn)
            Call Resh(ObjTable)
            Return ObjTable
        End Function
        ''' <summary>
        ''' Same as above, with the first two cmmEnd arguments omitted.
        ''' </summary>
        Overloads Public Function FilesDirInfo(ByRef cnn As SqlClient.SqlConnection) As System.Data.DataTable
            Dim ObjTable As DataTable = MyClass.cmmEnd(, , cnn)
            Call Resh(ObjTable)
            Return ObjTable
        End Function
    End Class
End Module
