' Fills the user dropdown according to the current user's admin level and sets both date inputs to
' today. Level 0 gives one "no permission" entry with value -1, and level 2 gives one entry for
' the user's own group. Level 1 builds a tree: each user from Cls_GetUsers in red, then its
' members prefixed with "└", then a preselected "all users" entry with value 0.
Imports GARRAVEX.UserConn
Imports ZaltaTro.ClTo_G
Imports GARRAVEX.KQSystem

Partial Public Class QKSystem_DataInfoAll
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        DateInput.Value = Now.ToShortDateString
        DateInput2.Value = Now.ToShortDateString

        Dim UsInfo As New UserInfo
        Dim Uconn As New UserConn
        ' A level other than 0, 1 or 2 matches no case and adds nothing to Select1.
        Select Case UsInfo.GetCkAdminNo(Uconn.UserUID)
            Case 0
                Dim dis As New ListItem
                dis.Value = -1
                dis.Text = "没有权限"
                Select1.Items.Add(dis)
            Case 1
                Dim Us As Cls_GetUsers = New Cls_GetUsers
                Dim Uc As UserConn = New UserConn
                Dim sqlcon As SqlClient.SqlConnection = Uc.GetSqlDBconn
                Dim dtus As DataTable

                Us.Mode = 4
                Us.OperationUid = Uc.UserUID
                Us.Password = Uc.UserPsw
                ' The user list is read and its connection closed before the loop, and each
                ' GetMembersList call below opens a separate connection.
                dtus = Us.GetUsers(sqlcon)
                sqlcon.Close()

                Select1.Items.Clear()

                For Each dr As DataRow In dtus.Rows
                    Dim dis As New ListItem
                    dis.Value = dr("Uid")
                    dis.Text = dr("CName")
                    dis.Attributes.Add("Style", "color:Red;")
                    Select1.Items.Add(dis)

                    ' The user's Uid is passed as the group id, so that user's member rows are
                    ' listed directly beneath its red row.
                    Dim GpList As DataTable = GetMembersList(dr("Uid"))

                    For Each drs As DataRow In GpList.Rows
                        Dim dis2 As New ListItem
                        dis2.Value = drs("Uid")
                        dis2.Text = "└" & drs("CName")
                        Select1.Items.Add(dis2)
                    Next

                Next
                Dim dis3 As New ListItem
                dis3.Value = 0
                dis3.Text = "全部用户"
                Select1.Items.Add(dis3)
                ' Selecting the last index makes the value-0 "all users" entry the default.
                Select1.SelectedIndex = Select1.Items.Count - 1

            Case 2
                Dim Uconn2 As New UserConn
                Dim dtg As DataTable = UsInfo.UserInfoGetUid(Uconn2.UserUID)

                Dim dis As New ListItem
                ' Only the first row is read, so the lookup for the current user must return at
                ' least one row.
                dis.Value = dtg.Rows(0).Item("GP")
                dis.Text = dtg.Rows(0).Item("GName")
                Select1.Items.Add(dis)
        End Select

    End Sub

    Function GetMembersList(ByVal Gid As Integer) As DataTable
        Dim ClGroupM As New Cls_GetGroupMembers
        Dim Uc As UserConn = New UserConn
        Dim sqlcon As SqlClient.SqlConnection = Uc.GetSqlDBconn
        Dim glist As DataTable

        ' Gid chooses the group, and the query uses the current user's UserConn credentials.
        ClGroupM.GroupUid = Gid
        ClGroupM.OperationUid = Uc.UserUID
        ClGroupM.Password = Uc.UserPsw
        glist = ClGroupM.GetGroupMembers(sqlcon)
        sqlcon.Close()
        GetMembersList = glist
    End Function


End Class
