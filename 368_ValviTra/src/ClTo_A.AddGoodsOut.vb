' Sends a quantity, an out-date, a goods user, an officer and a description through "addgoodsout".
' The class has the shape of the goods-in class with GoodsUser added, and its Integer result comes
' from cmmEnd.
Partial Public Module ClTo_A
    Public Class Cls_AddGoodsOut : Inherits ClToMod.ClsAcNec
        'AddGoodsOut
        Private m_iQuantity As Short
        ''' <summary>
        ''' OutDate is a String and is sent exactly as set; no date parsing or culture formatting
        ''' happens here.
        ''' </summary>
        Private m_dOutDate As String
        Private m_sGoodsUser As String
        Private m_sOfficer As String
        Private m_sDescription As String
        Public Property OutDate() As String
            Get
                Return m_dOutDate
            End Get
            Set(ByVal myv As String)
                m_dOutDate = myv
            End Set
        End Property
        Public Property GoodsUser() As String
            Get
                Return m_sGoodsUser
            End Get
            Set(ByVal myv As String)
                m_sGoodsUser = myv
            End Set
        End Property
        Public Property Officer() As String
            Get
                Return m_sOfficer
            End Get
            Set(ByVal myv As String)
                m_sOfficer = myv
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
        Public Property Quantity() As Short
            Get
                Return m_iQuantity
            End Get
            Set(ByVal myv As Short)
                m_iQuantity = myv
            End Set
        End Property
        Public Function AddGoodsOut(ByRef cnndata As Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "addgoodsout")
            With cmmdata.Parameters
                .Add("@Quantity", SqlDbType.VarChar).Value = m_iQuantity
                .Add("@OutDate", SqlDbType.VarChar).Value = m_dOutDate
                .Add("@GoodsUser", SqlDbType.VarChar).Value = m_sGoodsUser
                .Add("@Officer", SqlDbType.VarChar).Value = m_sOfficer
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' The return variable is handed to cmmEnd along with 3 and 4, and no other line
            ' assigns the Integer result.
            cmmEnd(AddGoodsOut, 3, 4)
        End Function
    End Class
End Module
