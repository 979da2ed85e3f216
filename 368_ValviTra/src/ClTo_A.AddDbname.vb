' Sends a database name, server name, description and status through "AddDbname". The Integer it
' returns comes from cmmEnd, and the caller sets the four properties before the call.
Partial Public Module ClTo_A
    Public Class Cls_AddDbname : Inherits ClToMod.ClsAcNew
        'AddDbname
        Private m_sDatabaseName As String
        Private m_sServerName As String
        Private m_sDescription As String
        ''' <summary>
        ''' Status is a Short but goes out as VarChar, so its text is sent: 1 is sent as "1".
        ''' </summary>
        Private m_iStatus As Short

        Public Property DatabaseName() As String
            Get
                Return m_sDatabaseName
            End Get
            Set(ByVal myv As String)
                m_sDatabaseName = myv
            End Set
        End Property
        Public Property ServerName() As String
            Get
                Return m_sServerName
            End Get
            Set(ByVal myv As String)
                m_sServerName = myv
            End Set
        End Property

        Public Property Status() As Short
            Get
                Return m_iStatus
            End Get
            Set(ByVal myv As Short)
                m_iStatus = myv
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
        Public Function AddDbname(ByRef cnndata As Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "AddDbname")
            With cmmdata.Parameters
                .Add("@DatabaseName", SqlDbType.VarChar).Value = m_sDatabaseName
                .Add("@ServerName", SqlDbType.VarChar).Value = m_sServerName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@Status", SqlDbType.VarChar).Value = m_iStatus
            End With
            ' The Integer result is never assigned except by handing the return variable to cmmEnd
            ' along with 2 and 2.
            cmmEnd(AddDbname, 2, 2)
        End Function
    End Class
End Module
