' Sends an ID, a RightID, a name and a description through "AddRole". The DataTable result comes
' from cmmEnd.
Partial Public Module ClTo_A
    Public Class Cls_AddRole : Inherits ClToMod.ClsAcNew
        'AddRole
        Private m_iID As Integer
        Private m_iRightID As Integer
        Private m_sName As String
        Private m_sDescription As String
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal myv As Integer)
                m_iID = myv
            End Set
        End Property
        Public Property RightID() As Integer
            Get
                Return m_iRightID
            End Get
            Set(ByVal myv As Integer)
                m_iRightID = myv
            End Set
        End Property
        Public Property Name() As String
            Get
                Return m_sName
            End Get
            Set(ByVal myv As String)
                m_sName = myv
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
        Public Function AddRole(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            cmmStar(cnndata, "AddRole")
            With cmmdata.Parameters
                ' ID and RightID are Integers but the parameters are VarChar, so their text is
                ' sent: 12 is sent as "12".
                .Add("@ID", SqlDbType.VarChar).Value = m_iID
                .Add("@RightID", SqlDbType.VarChar).Value = m_iRightID
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' The return variable is passed to cmmEnd along with 3 and 3, and nothing else assigns
            ' it.
            cmmEnd(AddRole, 3, 3)
        End Function
    End Class
End Module
