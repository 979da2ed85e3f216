Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.SessionState
Imports GARRAVEX

''' <summary>
''' Shows one user's record, chosen by the XUID query string, and saves edits to it from what
''' appears to be a modal dialog. Page_Load fills the labels, text boxes, dropdown and radio buttons
''' from UserInfoGetUid, then disables the rights controls based on the session user's IsAdmin and
''' GetCkAdminNo level. Button1_Click applies the same rules again on the server, maps the posted
''' UserType to CkAdmin, and parses the optional fields. It then calls UserInfoAddUpdate and runs
''' script that resubmits the calling window's form and closes the dialog. GetRowStr and GetRowInt
''' turn Nothing or DBNull cells into "" or 0.
''' </summary>
Public Class QKSystem_UserInfo
    Inherits System.Web.UI.Page

    Protected WithEvents Name As System.Web.UI.WebControls.Label
    Protected WithEvents SZBM As System.Web.UI.WebControls.Label
    Protected WithEvents Mac As System.Web.UI.WebControls.TextBox
    Protected WithEvents WorkId As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents workType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Radio1 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio2 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio3 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents AdminTr As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents GName As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents GPLink As System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents GPTr As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim uid As Integer = CInt(Request.QueryString("XUID"))
        Dim UserInfoC As New KQSystem.UserInfo(uid)
        UserInfoC.DbUserInfo.Mac = Request.Form("Mac")
        UserInfoC.DbUserInfo.WorkerID = WorkId.Text
        UserInfoC.DbUserInfo.WorkType = CShort(workType.Items(workType.SelectedIndex).Value)

        Dim SessionConn As New userconn.userconn
        ' Admins keep both flags true. A non-admin whose own level is not 1 cannot change rights
        ' at all. A level-1 non-admin cannot grant level 1 and cannot change a target that is
        ' already level 1.
        Dim canEditRights As Boolean = True
        Dim canGrantAll As Boolean = True
        If SessionConn.IsAdmin() = False Then
            If UserInfoC.GetCkAdminNo(SessionConn.UserUID) <> 1 Then
                canEditRights = False
            Else
                canGrantAll = False
                If UserInfoC.GetCkAdminNo(uid) = 1 Then
                    canEditRights = False
                End If
            End If
        End If

        ' Editing your own record skips the HasQuanXian_Uid check. Exiting here saves nothing and
        ' writes no script.
        If uid <> SessionConn.UserUID AndAlso Not (New KQSystem.UserInfo).HasQuanXian_Uid(uid) Then
            Exit Sub
        End If

        If canEditRights Then
            ' Any other posted value, or a blocked choice, leaves CkAdmin as it was loaded.
            Select Case Request.Form("UserType")
                Case "0"
                    UserInfoC.DbUserInfo.CkAdmin = 0
                Case "1"
                    If canGrantAll Then
                        UserInfoC.DbUserInfo.CkAdmin = 1
                    End If
                Case "2"
                    ' Level 2 is set only when GName resolves to a nonzero id through CTo_UID.
                    ' Otherwise CkAdmin and GP stay unchanged.
                    If GName.Value <> "" Then
                        Dim tmpGID As Integer = 0
                        Dim uc As New UserConn.UserFunction
                        tmpGID = uc.CTo_UID(GName.Value)

                        If tmpGID <> 0 Then
                            UserInfoC.DbUserInfo.CkAdmin = 2
                            UserInfoC.DbUserInfo.GP = tmpGID
                        End If
                    End If
            End Select
        End If
        ' A blank box keeps the stored value. If either conversion fails, Exit Sub runs before
        ' UserInfoAddUpdate, so nothing is saved, even if TextBox1 already parsed.
        Try
            If TextBox1.Text.Trim() <> "" Then UserInfoC.DbUserInfo.RuZhiShiJian = CDate(TextBox1.Text)
            If TextBox2.Text.Trim() <> "" Then UserInfoC.DbUserInfo.NianJia = CInt(TextBox2.Text)
        Catch ex As Exception
            Response.Write("<script>alert('入职时间或年假天数格式不正确');</script>")
            Exit Sub
        End Try
        UserInfoC.UserInfoAddUpdate()
        ' dialogArguments is the caller's window object passed to a modal dialog. Submitting its
        ' first form refreshes the caller. Response.End stops the rest of the page from rendering.
        Response.Write("<script>dialogArguments.document.forms[0].submit();window.close();</script>")
        Response.End()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Caching is turned off so each opening of the dialog shows current data.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        ' On postback the controls keep their posted values instead of being reloaded.
        If Page.IsPostBack = True Then Exit Sub
        Dim tmpUserInfo As New KQSystem.UserInfo
        Dim tmpDatatable As DataTable
        tmpDatatable = tmpUserInfo.UserInfoGetUid(CInt(Request.QueryString("XUID")))
        If tmpDatatable.Rows.Count > 0 Then
            Name.Text = tmpDatatable.Rows(0)("CName").ToString
            SZBM.Text = tmpDatatable.Rows(0)("SZBM").ToString & "&nbsp;&nbsp;" & tmpDatatable.Rows(0)("DRZW").ToString
            ' Only a stored WorkType of 0 changes the selection. A null value also reads as 0
            ' through GetRowInt and selects index 1.
            If GetRowInt(tmpDatatable.Rows(0)("WorkType")) = 0 Then
                workType.SelectedIndex = 1
            End If
            WorkId.Text = GetRowStr(tmpDatatable.Rows(0)("WorkerId"))
            Mac.Text = GetRowStr(tmpDatatable.Rows(0)("Mac"))


            ' Values other than 0, 1 and 2 leave all three radios unchecked.
            Select Case GetRowInt(tmpDatatable.Rows(0)("CKadmin"))
                Case 0
                    Radio1.Checked = True
                    GName.Value = "[不具有任何组管理权限]"
                    GPTr.Disabled = True
                    GPLink.Attributes.Remove("Onclick")
                Case 1
                    Radio2.Checked = True
                    GName.Value = "[对所有组有全权限]"
                    GPTr.Disabled = True
                    GPLink.Attributes.Clear()
                Case 2
                    Radio3.Checked = True
                    GName.Value = tmpDatatable.Rows(0)("GName").ToString
            End Select
        End If

        Dim SessionConn As New userconn.userconn

        ' This uses And, so GetCkAdminNo runs even for admins. A non-admin without level 1 gets
        ' every rights control disabled, matching canEditRights being False on click.
        If SessionConn.IsAdmin() = False And tmpUserInfo.GetCkAdminNo(SessionConn.UserUID) <> 1 Then
            AdminTr.Disabled = True
            GPTr.Disabled = True
            GPLink.Disabled = True
            GName.Disabled = True
            GPLink.Attributes.Clear()
        ElseIf SessionConn.IsAdmin() = False Then
            If Radio2.Checked = True Then
                AdminTr.Disabled = True
            Else
                Radio2.Disabled = True
            End If
        End If

        ' If no row exists, Rows(0) throws and the error is swallowed. If ruzhishijian is null,
        ' TextBox2 is already filled but TextBox1 stays empty.
        Try
            TextBox2.Text = GetRowStr(tmpDatatable.Rows(0)("NianJia"))
            TextBox1.Text = CDate(tmpDatatable.Rows(0)("ruzhishijian")).ToShortDateString
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns "" for Nothing or DBNull, and CStr of the value otherwise.
    ''' </summary>
    Public Function GetRowStr(ByVal Row) As String
        If Row Is Nothing Then
            Return ""
        ElseIf IsDBNull(Row) = True Then
            Return ""
        Else
            Return CStr(Row)
        End If
    End Function

    ''' <summary>
    ''' Returns 0 for Nothing, DBNull or empty text. Otherwise CInt is used, which throws on text
    ''' such as "abc".
    ''' </summary>
    Function GetRowInt(ByVal Row) As Integer
        If Row Is Nothing Then
            Return 0
        ElseIf IsDBNull(Row) = True Then
            Return 0
        ElseIf Row.ToString = "" Then
            Return 0
        Else
            Return CInt(Row)
        End If
    End Function
End Class
