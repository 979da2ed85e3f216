' Sends a role name, role password, name and description through "AddServer". The Integer result
' is whatever cmmEnd leaves in the return variable.
Partial Public Module ClTo_A
    Public Class Cls_AddServer : Inherits ClToMod.ClsAcNew
        'AddServer
        Private m_sRoleName As String
        Private m_sRolePassword As String
        Private m_sName As String
        Private m_sDescription As String

        Public Property RoleName() As String
            Get
                Return m_sRoleName
            End Get
            Set(ByVal myv As String)
                m_sRoleName = myv
            End Set
        End Property
        Public Property RolePassword() As String
            Get
                Return m_sRolePassword
            End Get
            Set(ByVal myv As String)
                m_sRolePassword = myv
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
        Public Function AddServer(ByRef cnndata As Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "AddServer")
            With cmmdata.Parameters
                ' RolePassword goes out under @RolePslwd, so the parameter name must stay as
                ' written. The parameters are added in a different order from the fields, which
                ' does not change which value each named parameter carries.
                .Add("@RolePslwd", SqlDbType.VarChar).Value = m_sRolePassword
                .Add("@RoleName", SqlDbType.VarChar).Value = m_sRoleName
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With
            ' The Integer result is set only by handing the return variable to cmmEnd along with 1
            ' and 3.
            cmmEnd(AddServer, 1, 3)
        End Function
    End Class
End Module
