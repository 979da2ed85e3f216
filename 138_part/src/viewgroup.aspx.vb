''' <summary>
''' Page that lists a group's members: on load it converts the XUID query value to an integer, binds
''' the table GetMeMber returns for it to GroupMembers, and sets UserCName from CTo_CName for the
''' same id. GetMeMber takes a connection and the operator uid and password from one UserConn
''' instance, passes them with the group id to Cls_GetGroupMembers, and closes the connection in all
''' cases.
''' </summary>
Public Class QKSystem_ViewGroup
    Inherits System.Web.UI.Page

    Protected WithEvents UserCName As Global.System.Web.UI.WebControls.Label

    Protected WithEvents GroupMembers As Global.System.Web.UI.WebControls.DataList

    Protected WithEvents WorkTimeInfoImg1 As Global.QKSystem_WorkTimeInfoImg

    Protected WithEvents InfoSet1 As Global.QKSystem_InfoSet

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '// 调用配置文件
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '调用Application
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing XUID becomes 0 under CInt, while a non-numeric value makes CInt throw before
        ' anything is bound.
        GroupMembers.DataSource = GetMeMber(CInt(Request.QueryString.Item("XUID")))
        GroupMembers.DataBind()

        Dim u As New GARRAVEX.UserConn.UserFunction
        UserCName.Text = u.CTo_CName(CInt(Request.QueryString.Item("XUID")))
        Dim rq As New GARRAVEX.KQSystem.UserInfo

    End Sub

    Public Function GetMeMber(ByVal GroupId As Integer) As DataTable
        Dim uc As New GARRAVEX.UserConn.UserConn
        Dim conn As SqlClient.SqlConnection = uc.GetSqlDBconn
        Dim cm As New ZaltaTro.ClTo_G.Cls_GetGroupMembers
        cm.OperationUid = uc.UserUID
        cm.Password = uc.UserPsw
        cm.GroupUid = GroupId
        Try
            ' Assigning to the function name sets the return value, so the table is still returned
            ' after Finally closes the connection.
            GetMeMber = cm.GetGroupMembers(conn)
        Finally
            ' Closes the connection once GetGroupMembers returns or throws.
            conn.Close()
        End Try
    End Function

End Class
