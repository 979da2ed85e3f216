Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Ajax
Imports GARRAVEX
Imports GARRAVEX.UserConn
Imports ZaltaTro.ClTo_F
Imports ZaltaTro.ClTo_I
Imports ZaltaTro.ClTo_G




Partial Public Class usrList2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared by Button1_Click, getSpecifyFieldValue and getUsrPhoneNum, each of which sets
    ''' OperationUid, Password and Mode again before calling GetUsers, so no settings carry over
    ''' between them.
    ''' </summary>
    Dim users As New ZaltaTro.ClTo_I.Cls_IsUserName
    Dim gUsr As New ZaltaTro.ClTo_G.Cls_GetUsers
    Dim gGrpM As New ZaltaTro.ClTo_G.Cls_GetGroupMembers

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The Ajax registration lets client script call the AjaxMethod functions below, and the
        ' list is refilled by LoadUsr on every load, postbacks included.
        Ajax.Utility.RegisterTypeForAjax(GetType(usrList2))
        LoadUsr()
    End Sub

    ''' <summary>
    ''' Gets credentials and the connection from UserConn rather than ClsPub, calls GetUsers in mode
    ''' 1, and closes the connection before returning the table.
    ''' </summary>
    Public Function GetUserList() As DataTable
        Dim uc As New GARRAVEX.UserConn.UserConn

        Dim cgu As New ZaltaTro.ClTo_G.Cls_GetUsers
        cgu.OperationUid = uc.UserUID
        cgu.Password = uc.UserPsw
        cgu.Mode = 1

        Dim cnZaltaTro As SqlConnection = uc.GetSqlDBconn()
        Dim dtZaltaTro As DataTable = cgu.GetUsers(cnZaltaTro)
        cnZaltaTro.Close()

        GetUserList = dtZaltaTro
    End Function

    ''' <summary>
    ''' Rebuilds Mul_SelSrc from the mode 1 user table, keeping only users whose CName or Name
    ''' contains the text typed in Text1, ordered by seq.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim pub As New ClsPub
        gUsr.OperationUid = pub.Gca.OperationUid
        gUsr.Password = pub.Gca.Password
        gUsr.Mode = 1

        Dim dt As DataTable
        Dim cnQuatatix As SqlConnection = pub.cnQuatatix
        dt = gUsr.GetUsers(cnQuatatix)
        cnQuatatix.Close()

        If dt Is Nothing Then
            Exit Sub
        End If

        Dim cUserCName As String
        Dim cSzBm As String
        Dim cDrzw As String
        Dim cAllInfo As String

        ' A bracket or wildcard typed is bracketed, so it is matched as it is.
        Dim cKey As String = System.Text.RegularExpressions.Regex.Replace(Text1.Value.Replace("'", "''"), "[\[\]*%]", "[$0]")
        ' For a typed key of Li the filter reads CName like '*Li*' or Name like '*Li*'. Single
        ' quotes were doubled above, so a typed quote cannot end the literal.
        Dim sDr As String = "CName like '*" & cKey & "*' or Name like '*" & cKey & "*'"
        Dim dv As New DataView(dt, sDr, "seq", DataViewRowState.CurrentRows)
        Mul_SelSrc.Items.Clear()
        Dim li As System.Web.UI.WebControls.ListItem
        Dim I As Integer
        For I = 0 To dv.Count - 1
            li = New System.Web.UI.WebControls.ListItem

            cUserCName = dv(I)("CName")
            cSzBm = IIf(IsDBNull(dv(I)("SZBM")), "", dv(I)("SZBM"))
            cDrzw = IIf(IsDBNull(dv(I)("DRZW")), "", dv(I)("DRZW"))
            ' Builds the department and position suffix. For example, SZBM "Sales" with DRZW "Mgr"
            ' gives "(Sales-Mgr)", and both empty gives "(-)", which is then dropped.
            cAllInfo = "(" & cSzBm.Trim & "-" & cDrzw.Trim & ")"
            If cAllInfo = "(-)" Then
                cAllInfo = ""
            ElseIf cAllInfo.Chars(1) = "-" Then
                cAllInfo = cAllInfo.Replace("-", "")
            End If

            Dim cText As String = cUserCName & cAllInfo
            li.Text = cText
            ' The item value is the bare CName without the suffix, which the Ajax methods below
            ' take as UsrCName.
            li.Value = IIf(IsDBNull(dv(I)("CName")), "", dv(I)("CName"))
            If dv(I)("IsMember") = 1 Then '标示高亮显示 
                li.Attributes.Add("style", "COLOR: #0000ff;")
            End If

            Mul_SelSrc.Items.Add(li)
        Next
    End Sub

    ''' <summary>
    ''' Fills Mul_SelSrc from the mode 2 user table in table order, using a local Cls_GetUsers that
    ''' hides the shared field.
    ''' </summary>
    Private Sub LoadUsr()
        Dim pub As New ClsPub
        Dim dt As DataTable
        Dim gUsr As New ZaltaTro.ClTo_G.Cls_GetUsers

        gUsr.OperationUid = pub.Gca.OperationUid
        gUsr.Password = pub.Gca.Password
        gUsr.Mode = 2

        Dim cnQuatatix As SqlConnection = pub.cnQuatatix
        dt = gUsr.GetUsers(cnQuatatix)
        cnQuatatix.Close()

        If dt Is Nothing Then
            Exit Sub
        End If

        Dim cUserCName As String
        Dim cDrzw As String

        Dim dv As New DataView(dt, "", "", DataViewRowState.CurrentRows)
        ' Caps the list at 30 items. With 45 rows nMaxC is 29, so indices 0 to 29 are used. With
        ' no rows it is -1 and the loop does not run.
        Dim nMaxC As Integer = IIf(dv.Count > 30, 29, dv.Count - 1)

        Dim cSzBm As String
        Dim cAllInfo As String
        Dim li As System.Web.UI.WebControls.ListItem
        For I As Integer = 0 To nMaxC
            li = New System.Web.UI.WebControls.ListItem

            cUserCName = IIf(IsDBNull(dv(I)("CName")), "", dv(I)("CName"))
            cSzBm = IIf(IsDBNull(dv(I)("SZBM")), "", dv(I)("SZBM"))
            cDrzw = IIf(IsDBNull(dv(I)("DRZW")), "", dv(I)("DRZW"))
            cAllInfo = "(" & cSzBm.Trim & "-" & cDrzw.Trim & ")"
            If cAllInfo = "(-)" Then
                cAllInfo = ""
            ElseIf cAllInfo.Chars(1) = "-" Then
                cAllInfo = cAllInfo.Replace("-", "")
            End If

            Dim cText As String = cUserCName & cAllInfo
            li.Text = cText
            li.Value = IIf(IsDBNull(dv(I)("CName")), "", dv(I)("CName"))
            If dv(I)("IsMember") = 1 Then '标示高亮显示 
                li.Attributes.Add("style", "COLOR: #0000ff;")
            End If

            Mul_SelSrc.Items.Add(li)
        Next
    End Sub

    ''' <summary>
    ''' Looks up the user by name in mode 0 and returns the column named FieldName from the first
    ''' row. It returns an empty string when no table or no row comes back.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.Read)> Public Function getSpecifyFieldValue(ByVal FieldName As String, ByVal UsrCName As String) As String
        Dim pub As New ClsPub
        gUsr.OperationUid = pub.Gca.OperationUid
        gUsr.Password = pub.Gca.Password
        gUsr.Mode = 0
        gUsr.Name = UsrCName

        Dim cnQuatatix As SqlConnection = pub.cnQuatatix
        Dim dt As DataTable = gUsr.GetUsers(cnQuatatix)
        cnQuatatix.Close()

        If Not dt Is Nothing Then
            Dim dv As New DataView(dt)
            If dv.Count > 0 Then
                getSpecifyFieldValue = dv.Item(0)(FieldName)
            Else
                getSpecifyFieldValue = ""
            End If
        Else
            getSpecifyFieldValue = ""
        End If
    End Function

    ''' <summary>
    ''' 获取用户手机号码
    ''' </summary>
    ''' <param name="UsrCName">用户中文名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.Read)> Public Function getUsrPhoneNum(ByVal UsrCName As String) As String
        ' Makes two GetUsers calls on one connection, which stays open until the second call
        ' finishes.
        Dim pub As New ClsPub
        Dim dt As DataTable
        Dim cnQuatatix As SqlConnection = pub.cnQuatatix

        gUsr.OperationUid = pub.Gca.OperationUid
        gUsr.Password = pub.Gca.Password
        gUsr.Mode = 0
        gUsr.Name = UsrCName
        dt = gUsr.GetUsers(cnQuatatix)

        ' The UID of the first row found for UsrCName is passed as Mode to the second call, whose
        ' Name is "MemberList".
        Dim nGroupId As Integer = dt.Rows(0).Item("UID")

        gUsr.OperationUid = pub.Gca.OperationUid
        gUsr.Password = pub.Gca.Password
        gUsr.Mode = nGroupId
        gUsr.Name = "MemberList"
        dt = gUsr.GetUsers(cnQuatatix)
        cnQuatatix.Close()

        Dim strReturnVal As String = ""

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow
                For Each dr In dt.Rows
                    ' Joins YDDH from each returned row with commas, and the trailing comma is
                    ' trimmed after the loop. For example, rows 139 and 138 give "139,138," and
                    ' then "139,138".
                    strReturnVal = strReturnVal & dr.Item("YDDH") & ","
                Next
                getUsrPhoneNum = strReturnVal.TrimEnd(",")
            Else
                getUsrPhoneNum = ""
            End If
        Else
            getUsrPhoneNum = ""
        End If
    End Function

End Class
