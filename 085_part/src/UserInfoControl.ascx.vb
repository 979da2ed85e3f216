''' <summary>
''' A user control that shows one of three panels chosen by the XUID query-string value: a person's
''' details, a group's member list, or the All table. XUID "0" shows All. Any other value is looked
''' up with GetUser, and that row's IsMember flag routes to GroupSub or PersonSub. Each routine
''' reads XUID again, fills its own labels or list, and makes its own panel visible.
''' </summary>
Public Class QKSystem_UserInfoControl
    Inherits System.Web.UI.UserControl

    Protected WithEvents UserCName As System.Web.UI.WebControls.Label
    Protected WithEvents SZBM As System.Web.UI.WebControls.Label
    Protected WithEvents DRZW As System.Web.UI.WebControls.Label
    Protected WithEvents WorkId As System.Web.UI.WebControls.Label
    Protected WithEvents Mac As System.Web.UI.WebControls.Label
    Protected WithEvents Person As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents GroupMembers As System.Web.UI.WebControls.DataList
    Protected WithEvents Group As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents All As System.Web.UI.HtmlControls.HtmlTable

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' All panels start hidden, so at most one shows, and none does when GetUser returns no
        ' rows.
        Group.Visible = False
        Person.Visible = False
        All.Visible = False
        If Request.QueryString("XUID") = "0" Then
            All.Visible = True
        Else
            Dim Xtb As DataTable = (New GARRAVEX.UserConn.UserConn).GetUser(Request.QueryString("XUID"))
            If Xtb.Rows.Count = 0 Then Exit Sub

            ' Only an IsMember value equal to 1 selects the group view; any other value, 0
            ' included, falls through to the person view.
            If Xtb.Rows(0).Item("IsMember") = 1 Then
                GroupSub()
            Else
                '暂时共用"查看用户信息"子程序
                PersonSub()
            End If
        End If
    End Sub

    Public Sub PersonSub()
        Person.Visible = True
        Dim tb As DataTable = (New GARRAVEX.KQSystem.UserInfo).UserInfoGetUid(Request.QueryString("XUID"))
        ' With no UserInfo row, only the name label is filled, from CTo_CName on XUID, and the
        ' other labels keep their markup text.
        If tb.Rows.Count = 0 Then
            UserCName.Text = (New GARRAVEX.UserConn.UserFunction).CTo_CName(Request.QueryString("XUID"))
        Else
            UserCName.Text = GetRowStr(tb.Rows(0).Item("CName"))
            SZBM.Text = GetRowStr(tb.Rows(0).Item("SZBM"))
            DRZW.Text = GetRowStr(tb.Rows(0).Item("DRZW"))
            WorkId.Text = GetRowStr(tb.Rows(0).Item("WorkerId"))
            Mac.Text = GetRowStr(tb.Rows(0).Item("Mac"))
            ' Both a null and an empty Mac reach here as "" through GetRowStr, so either one gets
            ' the fixed placeholder.
            If Mac.Text = "" Then Mac.Text = "[未设置]"
        End If
    End Sub

    Public Sub GroupSub()
        Group.Visible = True
        ' XUID is a string passed to an Integer parameter, so a non-numeric value fails to convert
        ' here.
        Dim GroupMeMbersData As DataTable = GetMeMber(Request.QueryString("XUID"))
        GroupMembers.DataSource = GroupMeMbersData
        GroupMembers.DataBind()
        Label1.Text = (New GARRAVEX.UserConn.UserFunction).CTo_CName(Request.QueryString("XUID"))
        '读取分组信息

        Dim Ykk As New GARRAVEX.KQSystem.UserInfo

    End Sub

    ''' <summary>
    ''' Both Nothing and DBNull become "", and any other value is returned through implicit
    ''' conversion to String.
    ''' </summary>
    Function GetRowStr(ByVal Row) As String
        If Row Is Nothing Then
            Return ""
        ElseIf IsDBNull(Row) Then
            Return ""
        Else
            Return Row
        End If
    End Function

    Function GetMeMber(ByVal GroupId As Integer) As DataTable
        Dim Cn As New GARRAVEX.UserConn.UserConn
        Dim SqlDBconn As SqlClient.SqlConnection = Cn.GetSqlDBconn
        Dim ClsGm As New ZaltaTro.ClTo_G.Cls_GetGroupMembers '分组信息
        ' The operator identity and password come from the same UserConn instance that supplied
        ' the connection.
        ClsGm.OperationUid = Cn.UserUID
        ClsGm.Password = Cn.UserPsw
        ClsGm.GroupUid = GroupId
        Dim tb As DataTable = ClsGm.GetGroupMembers(SqlDBconn)
        SqlDBconn.Close()
        Return tb
    End Function

End Class
