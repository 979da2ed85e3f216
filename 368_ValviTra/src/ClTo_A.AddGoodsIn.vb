' Sends a quantity, an in-date, an officer and a description through "addgoodsin". The Integer
' result comes from cmmEnd.
Partial Public Module ClTo_A
    Public Class Cls_AddGoodsIn : Inherits ClToMod.ClsAcNec
        'AddGoodsIn
        Private m_iQuantity As Short
        ''' <summary>
        ''' InDate is text and is passed on exactly as set, with no date parsing here.
        ''' </summary>
        Private m_dInDate As String
        Private m_sOfficer As String
        Private m_sDescription As String
        Public Property InDate() As String
            Get
                Return m_dInDate
            End Get
            Set(ByVal myv As String)
                m_dInDate = myv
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
        Public Function AddGoodsIn(ByRef cnndata As Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "addgoodsin")
            With cmmdata.Parameters
                .Add("@Quantity", SqlDbType.VarChar).Value = m_iQuantity
                .Add("@InDate", SqlDbType.VarChar).Value = m_dInDate
                .Add("@Officer", SqlDbType.VarChar).Value = m_sOfficer
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' Only cmmEnd, which is given the return variable along with 2 and 3, can set the
            ' Integer result.
            cmmEnd(AddGoodsIn, 2, 3)
        End Function
    End Class
End Module
