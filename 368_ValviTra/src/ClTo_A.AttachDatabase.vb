' Sends a database name, a role, a role password and a path through "AttachDatabase". It returns
' the Integer that cmmEnd leaves in the return variable.
Partial Public Module ClTo_A
    Public Class Cls_AttachDatabase : Inherits ClToMod.ClsAcNex
        'AttachDatabase
        Private m_sDatabaseName As String
        Private m_sQuatatixRole As String
        Private m_sRolePassword As String
        ''' <summary>
        ''' RPath is sent unchanged as text; no path checks or joining are done in this class.
        ''' </summary>
        Private m_sRPath As String

        Public Property DatabaseName() As String
            Get
                Return m_sDatabaseName
            End Get
            Set(ByVal myv As String)
                m_sDatabaseName = myv
            End Set
        End Property
        Public Property QuatatixRole() As String
            Get
                Return m_sQuatatixRole
            End Get
            Set(ByVal myv As String)
                m_sQuatatixRole = myv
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
        Public Property RPath() As String
            Get
                Return m_sRPath
            End Get
            Set(ByVal myv As String)
                m_sRPath = myv
            End Set
        End Property
        Public Function AttachDatabase(ByRef cnndata As Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "AttachDatabase")
            With cmmdata.Parameters
                .Add("@DatabaseName", SqlDbType.VarChar).Value = m_sDatabaseName
                .Add("@QuatatixRole", SqlDbType.VarChar).Value = m_sQuatatixRole
                ' RolePassword goes out under the parameter name @RolePslwd, which must stay as
                ' written.
                .Add("@RolePslwd", SqlDbType.VarChar).Value = m_sRolePassword
                .Add("@RPath", SqlDbType.VarChar).Value = m_sRPath
            End With
            ' The Integer result is set only by passing the return variable to cmmEnd along with 1
            ' and 0.
            cmmEnd(AttachDatabase, 1, 0)
        End Function
    End Class
End Module
