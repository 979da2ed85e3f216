' Fills a person's display labels from the first info row matching the XUID query value, or only
' the name through a separate lookup when no row exists.
Imports GARRAVEX

Partial Class UserManager_ViewPerson
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim UserInfo As New KQSystem.UserInfo

        ' CInt throws when XUID is missing or not numeric.
        Dim UserInfoTable As DataTable = UserInfo.UserInfoGetUid(CInt(Request.QueryString("XUID")))

        If UserInfoTable.Rows.Count = 0 Then
            Dim UserFunction As New UserConn.UserFunction

            UserCName.Text = UserFunction.CTo_CName(CInt(Request.QueryString("XUID")))
        Else
            UserCName.Text = GetRowStr(UserInfoTable.Rows(0).Item("CName"))
            SZBM.Text = GetRowStr(UserInfoTable.Rows(0).Item("SZBM"))
            DRZW.Text = GetRowStr(UserInfoTable.Rows(0).Item("DRZW"))
            Mac.Text = GetRowStr(UserInfoTable.Rows(0).Item("Mac"))
            WorkId.Text = GetRowStr(UserInfoTable.Rows(0).Item("Workerid"))

            ' An empty or null Mac shows a placeholder instead of a blank label.
            If Mac.Text = "" Then
                Mac.Text = "[未设置]"
            End If

        End If

    End Sub

    ''' <summary>
    ''' Nothing or DBNull becomes an empty string, so labels never receive a null.
    ''' </summary>
    Function GetRowStr(ByVal Row As Object) As String

        If Row Is Nothing Then
            GetRowStr = ""
        ElseIf IsDBNull(Row) Then
            GetRowStr = ""
        Else
            GetRowStr = CType(Row, String)
        End If

    End Function


End Class
