Imports ZaltaTro, ZaltaTro.ClTo_G, ZaltaTro.ClToMod, GARRAVEX, Chat, Chat.ChatNew, Chat.ChatNew.ChatEnum
Imports Ajax, GARRAVEX.UserConn

Partial Class Control_UserTree_UserTree_chat
    Inherits System.Web.UI.UserControl

    Public _Onclick As String = "alert(obj.Uid);"
    Public _ColName As String = "DRZW"
    Public _OneSelect As Boolean = True
    Public _RowFilter As String = ""
    Public _FindUser As Boolean = True
    Public _CanGroup As Boolean = False
    Public _CanUser As Boolean = True
    Public _Oncontextmenu As String = ""
    Public _mouseColor As Boolean = True
    Public _TopUid As Integer = 0
    Public _GroupNullTip As String = ""
    Public _CheckUser As String = ""
    Public _ChatroomID As Integer
    Public _InnerHeight As Integer = 315 '内部组件的高度

    ''' <summary>
    ''' The AjaxMethod attribute exposes this function to client script once Page_Load registers the
    ''' type. ReadWrite gives the call read and write access to session state, as it does for every
    ''' Ajax method in this class.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function GetGroup(ByVal GroupId As Integer, ByVal RowFilter As String) As DataView

        Dim OPconn As New GARRAVEX.UserConn.UserConn
        Dim mycn As SqlClient.SqlConnection = OPconn.GetSqlDBconn

        Dim TOGroupMembers As New Cls_GetGroupMembers
        TOGroupMembers.GroupUid = GroupId
        TOGroupMembers.OperationUid = OPconn.UserUID
        TOGroupMembers.Password = OPconn.UserPsw

        Dim DtGroup As DataTable = Nothing
        ' The Finally block closes the connection even when GetGroupMembers throws. The exception
        ' still propagates to the caller, so DtGroup is never used if the query fails.
        Try
            DtGroup = TOGroupMembers.GetGroupMembers(mycn)
        Finally
            mycn.Close()
        End Try

        ' For the root (GroupId 0), two synthetic groups are appended after the query: Uid 4096
        ' and Uid -1. Both are marked IsMember 1. Their seq is left at the column default, so
        ' where they land in the seq-sorted view depends on that default.
        If GroupId = 0 Then
            Dim drGroup As DataRow
            drGroup = DtGroup.NewRow
            drGroup("Uid") = 4096
            drGroup("CName") = "系统管理员组"
            drGroup("IsMember") = 1
            DtGroup.Rows.Add(drGroup)
            drGroup = DtGroup.NewRow
            drGroup("Uid") = -1
            drGroup("CName") = "未加入组的用户"
            drGroup("IsMember") = 1
            DtGroup.Rows.Add(drGroup)
        End If

        ' RowFilter is a DataView filter expression, and an empty string applies no filter.
        ' CurrentRows keeps added and unchanged rows but excludes deleted ones.
        GetGroup = New DataView(DtGroup, RowFilter, "seq", DataViewRowState.CurrentRows)
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function SearchUser(ByVal SearchText As String, ByVal RowFilter As String) As DataView

        Dim OPconn As New GARRAVEX.UserConn.UserConn
        Dim mycn As SqlClient.SqlConnection = OPconn.GetSqlDBconn

        Dim TOGetUsers As New Cls_GetUsers
        TOGetUsers.Mode = 0
        ' The search text is wrapped in % wildcards for a contains-style match. For example, "li"
        ' becomes "%li%", and an empty search becomes "%%".
        TOGetUsers.Name = "%" + SearchText + "%"
        TOGetUsers.OperationUid = OPconn.UserUID
        TOGetUsers.Password = OPconn.UserPsw

        Dim DTUsers As DataTable = Nothing
        Try
            DTUsers = TOGetUsers.GetUsers(mycn)
        Finally
            mycn.Close()
        End Try

        ' An empty sort string keeps the rows in the order GetUsers returned them.
        SearchUser = New DataView(DTUsers, RowFilter, "", DataViewRowState.CurrentRows)
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function CheckOnline(ByVal Uid As Integer) As Boolean
        Dim tu As New LoginUser
        tu.Uid = Uid

        Dim ll As New LoginInfo
        CheckOnline = ll.OnlineStatus(tu)
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function CheckMemberExist(ByVal Mid As Integer, ByVal Uid As Integer) As Boolean
        Dim mm As New MMembersInfo
        Dim rm As New RoomMemberOperate
        mm.MID = Mid
        ' CBool turns whatever MemberExist returns into the Boolean the client expects.
        CheckMemberExist = CBool(rm.MemberExist(mm, Uid))
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function GetOprUid() As Integer
        Dim oprc As New GARRAVEX.UserConn.UserConn
        GetOprUid = oprc.Get_UID
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registration has to happen on every load so the page emits the client proxies for the
        ' AjaxMethod functions.
        Ajax.Utility.RegisterTypeForAjax(GetType(Control_UserTree_UserTree_chat))
        ' _FindUser is read here, so it must be set before Load, for example as a markup
        ' attribute, to hide the search area.
        If _FindUser = False Then
            FindDiv.Style.Add("display", "none")
        End If
    End Sub

End Class
