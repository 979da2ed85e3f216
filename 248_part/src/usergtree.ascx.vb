''' <summary>
''' Serves a user/group tree control by exposing two Ajax-callable methods, GetGroup and SearchUser,
''' which return DataViews to client script. Each method takes a SQL connection from UserConn and
''' passes that object's UserUID and UserPsw to a query object. It then closes the connection and
''' wraps the resulting table in a DataView filtered by the caller's RowFilter expression. Page_Load
''' registers the class for Ajax so the browser can reach these methods, and hides the search area
''' when _FindUser is False.
''' </summary>
Public Class Control_UserTree_UserGTree
    Inherits System.Web.UI.UserControl

    Public _Onclick As String = "alert(obj.Uid);"
    Public _ColName As String = "DRZW"
    Public _OneSelect As Boolean = True
    Public _RowFilter As String = ""


    Public _FindUser As Boolean = True
    Public _CanGroup As Boolean = True
    Public _Oncontextmenu As String = ""
    Public _mouseColor As Boolean = True
    Public _TopUid As Integer = 0
    Public _AdminGroup As Boolean = True
    Public _NoGroup As Boolean = True

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetGroup(ByVal GroupId As Integer, ByVal RowFilter As String) As DataView
        Dim UCls As New GARRAVEX.UserConn.UserConn
        Dim cn As SqlClient.SqlConnection = UCls.GetSqlDBconn
        Dim dtf As DataTable = Nothing
        ' The Finally closes the connection even when GetGroupMembers throws; the exception then
        ' propagates and no extra rows are added.
        Try
            Dim clto_gm As New ZaltaTro.ClTo_G.Cls_GetGroupMembers
            clto_gm.GroupUid = GroupId
            clto_gm.OperationUid = UCls.UserUID
            clto_gm.Password = UCls.UserPsw
            dtf = clto_gm.GetGroupMembers(cn)
        Finally
            cn.Close()
        End Try

        ' Only for group 0, two extra rows with Uid 4096 and Uid -1 are appended, both with
        ' IsMember 1.
        If GroupId = 0 Then
            Dim row As DataRow = dtf.NewRow
            row("Uid") = 4096
            row("CName") = "系统管理员组"
            row("IsMember") = 1
            dtf.Rows.Add(row)
            row = dtf.NewRow
            row = dtf.NewRow()
            row("Uid") = -1
            row("CName") = "未加入组的用户"
            row("IsMember") = 1
            dtf.Rows.Add(row)
        End If

        ' An empty RowFilter keeps every current row, and the view is sorted by seq, so the table
        ' must contain that column.
        Return New DataView(dtf, RowFilter, "seq", DataViewRowState.CurrentRows)
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function SearchUser(ByVal SearchText As String, ByVal RowFilter As String) As DataView
        Dim UCls As New GARRAVEX.UserConn.UserConn
        Dim cn As SqlClient.SqlConnection = UCls.GetSqlDBconn
        Dim clto_gm As New ZaltaTro.ClTo_G.Cls_GetUsers
        clto_gm.Mode = 0
        ' The text is wrapped in % on both sides, so "li" becomes "%li%" and an empty search gives
        ' "%%".
        clto_gm.Name = "%" + SearchText + "%"
        clto_gm.OperationUid = UCls.UserUID
        clto_gm.Password = UCls.UserPsw
        Dim dt As DataTable = clto_gm.GetUsers(cn)
        cn.Close()
        ' An empty sort string keeps the table's own row order.
        Return New DataView(dt, RowFilter, "", DataViewRowState.CurrentRows)
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This registration runs on every load, postbacks included, so the client can call
        ' GetGroup and SearchUser.
        Ajax.Utility.RegisterTypeForAjax(GetType(Control_UserTree_UserGTree))
        If Not _FindUser Then
            FindDiv.Style.Add("display", "none")
        End If
    End Sub

#Region "控件声明.Designer生成代码-错误时不能修改!   "

    Protected WithEvents GTreeSpan As System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents UserDiv As System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents allTree As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents FindText As System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents Find As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents FindDiv As System.Web.UI.HtmlControls.HtmlGenericControl

#End Region

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property


End Class
