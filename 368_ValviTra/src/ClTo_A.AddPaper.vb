' Sends a single Quantity through "AddPaper" and returns the Integer that cmmEnd leaves in the
' return variable.
Partial Public Module ClTo_A
    Public Class Cls_AddPaper : Inherits ClToMod.ClsAcNec
        Private m_iQuantity As Short
        Public Property Quantity() As Integer
            Get
                Return m_iQuantity
            End Get
            Set(ByVal myv As Integer)
                ' The property is Integer but the field is Short, so setting a value such as 40000
                ' raises an OverflowException here rather than at send time.
                m_iQuantity = myv
            End Set
        End Property
        Public Function AddPaper(ByRef cnndata As Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "AddPaper")
            With cmmdata.Parameters
                .Add("@Quantity", SqlDbType.VarChar).Value = m_iQuantity
            End With
            cmmEnd(AddPaper, 1, 0)
        End Function
    End Class
End Module
