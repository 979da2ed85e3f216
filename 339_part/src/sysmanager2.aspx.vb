' Serves a group-membership editor driven by client script: GetUser returns an HTML table of
' candidates or current members, and AddUser or DelUser change one membership. GetUser builds on
' SearchUserList, which loads the group's members and, for the all-users panel, the matching users
' with those members removed. Each call opens the connection from ClsPub into the shared cnn field
' and closes it itself, and Page_Unload closes it again. Results go back as HTML or short status
' strings, where "ok" means success.
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_A
Imports ZaltaTro.ClTo_U
Imports ZaltaTro.ClTo_C
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Public Class UserManager_SysManager2
    Inherits System.Web.UI.Page
    Dim clpub As New ClsPub
    ''' <summary>
    ''' Shared by every method; each one reassigns it from cnQuatatix before use, so only the latest
    ''' connection is still held when Page_Unload runs.
    ''' </summary>
    Dim cnn As SqlConnection
    Dim gUsr As New Cls_GetUsers
    Dim MemberDt As DataTable
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registration lets client script call the functions marked with AjaxMethodAttribute
        ' below.
        Ajax.Utility.RegisterTypeForAjax(GetType(UserManager_SysManager2))
    End Sub
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub
    '获取用户列表
    Public Function SearchUserList(ByVal Key As String, ByVal mUid As Integer, ByVal nDIV As String) As DataTable
        cnn = clpub.cnQuatatix
        '取出已经是该组成员的名单
        Dim gMem As New Cls_GetGroupMembers
        gMem.GroupUid = mUid

        MemberDt = gMem.GetGroupMembers(cnn)
        Dim i As Int16
        ' Keeps only members whose CName contains Key: with Key "ab" the filter is CName not like
        ' '*ab*', and the selected rows are removed.
        Dim Rows() As DataRow = MemberDt.Select("CName not like '*" & EscapeLike(Key) & "*'")
        For i = 0 To CShort(Rows.Length - 1)
            MemberDt.Rows.Remove(Rows(i))
        Next
        MemberDt.AcceptChanges()
        Dim tb As DataTable
        If nDIV = "AllUsrDIV" Then  '取出不在该组中的用户
            ' An empty Key selects mode 2 with no name; otherwise mode 0 with the pattern %Key%.
            gUsr.Mode = IIf(Key = "", 2, 0)
            gUsr.Name = IIf(Key = "", "", "%" & Key & "%")
            tb = gUsr.GetUsers(cnn)
            ' MemberDt now holds only the members that match the search. Each of them is removed from
            ' the user list by Uid, so this list shows only non-members.
            For i = 0 To CShort(MemberDt.Rows.Count - 1)
                Rows = tb.Select("Uid=" & MemberDt.Rows(i)("Uid"))
                If Rows.Length > 0 Then
                    tb.Rows.Remove(Rows(0))
                End If
            Next
            tb.AcceptChanges()
        Else
            ' Adds the szbm, yddh and drzw columns that GetUser reads and sorts on; they are added
            ' with no values.
            MemberDt.Columns.Add("szbm")
            MemberDt.Columns.Add("yddh")
            MemberDt.Columns.Add("drzw")
            tb = MemberDt
        End If

        cnn.Close()
        Return tb
    End Function

    ''' <summary>
    ''' Escapes text for a DataTable LIKE literal: *, %, [ and ] are wrapped in brackets so they
    ''' match literally, and apostrophes are doubled. For example "a*b'c" becomes "a[*]b''c". A
    ''' Nothing input yields "".
    ''' </summary>
    Private Function EscapeLike(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Dim sb As New StringBuilder()
        For Each ch As Char In s
            Select Case ch
                Case "*"c, "%"c, "["c, "]"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    Private Function HtmlText(ByVal s As Object) As String
        ' The result is written into single-quoted HTML attributes, so apostrophes are also
        ' encoded as &#39;.
        Return System.Web.HttpUtility.HtmlEncode(CStr(s)).Replace("'", "&#39;")
    End Function

    <Ajax.AjaxMethodAttribute(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetUser(ByVal Key As String, ByVal mUid As Integer, ByVal nDIV As String) As String

        Dim Rows() As DataRow
        Dim RowFilter As String = ""


        ' An empty filter keeps every row; sorting is by SZBM, then CName, ascending.
        Rows = SearchUserList(Key, mUid, nDIV).Select(RowFilter, "SZBM,CName Asc")
        Dim sbtb As New StringBuilder("<table  border='0' cellspacing='0' cellpadding='0' width='100%' style='font-size:12px'>")
        Dim I As Integer
        Dim IsMember As Integer
        Dim Uid As Integer
        Dim sCName As String
        Dim sBM As String = ""
        Dim sPhone As String = ""
        Dim sStyle As String
        Dim sImg As String
        For I = 0 To CInt(IIf(Rows.Length > 50, 49, Rows.Length - 1))
            If CInt(Rows(I)("Uid")) > 10000 Then

                IsMember = CInt(Rows(I)("IsMember"))
                Uid = CInt(Rows(I)("Uid"))
                sCName = CStr(Rows(I)("CName"))
                sBM = CStr(clpub.TrimNullEmpty(Rows(I)("SZBM"), ""))
                sPhone = CStr(clpub.TrimNullEmpty(Rows(I)("YDDH"), ""))
                ' A nonzero IsMember gives blue text and the second icon.
                sStyle = CStr(IIf(IsMember = 0, "", "color:#0066CC;"))
                sImg = CStr(IIf(IsMember = 0, "<img src='images/Author_OK.gif'/>&nbsp;", "<img src='images/Author_OK2.gif'/>&nbsp;"))
                sbtb.Append("<tr onmouseover='MVItem(this);'")
                sbtb.Append("onmouseout='MOItem(this);'")
                ' A double-click calls fDel in the member panel and fAdd in any other panel.
                sbtb.Append("ondblclick=" & IIf(nDIV = "MemberDIV", "fDel() ", "fAdd() "))
                sbtb.Append("onclick='HLItem(this);'")
                ' The row's values are stored as attributes for the client script; text values
                ' pass through HtmlText because they sit inside single quotes.
                sbtb.Append("IsMember='" + IsMember.ToString() + "' ")
                sbtb.Append("Uid='" + Uid.ToString() + "' ")
                sbtb.Append("CName='" + HtmlText(sCName) + "' ")
                sbtb.Append("BM='" + HtmlText(sBM) + "' ")
                sbtb.Append("ZW='" & HtmlText(clpub.TrimNullEmpty(Rows(I)("DRZW"), "")) & "' ")
                sbtb.Append("Phone='" + HtmlText(sPhone) + "' >")
                sbtb.Append("<td width=50%>")
                sbtb.Append("<div style='margin-bottom:2px; margin-top:2px;margin-left:2px'>")
                sbtb.Append(sImg)
                sbtb.Append("<span style='" + sStyle + "'>")
                sbtb.Append(HtmlText(sCName))
                sbtb.Append("<br>" & HtmlText(sPhone.ToString()) & "")
                sbtb.Append("</span>")
                sbtb.Append("</div>")
                sbtb.Append("</td>")
                sbtb.Append("<td width=50%>")
                sbtb.Append("<div style='margin-bottom:2px; margin-top:2px;color:#808080;'>")
                sbtb.Append(HtmlText(sBM))
                sbtb.Append("<br>" & HtmlText(clpub.TrimNullEmpty(Rows(I)("DRZW"), "")))
                sbtb.Append("</div></td></tr>")
                sbtb.Append("<tr><td colspan='2' hight='1' align='center'><img src='images/indexin_33.jpg' ></img></td></tr>")
            End If
        Next
        sbtb.Append("</table>")
        Return sbtb.ToString()

    End Function
    <Ajax.AjaxMethodAttribute(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function AddUser(ByVal gupUid As Integer, ByVal memUid As Integer) As String
        cnn = clpub.cnQuatatix
        Try
        Dim gAdd As New Cls_AddGroupMembers
        gAdd.GroupUid = gupUid
        gAdd.MemberUid = memUid
        ' A nonzero result counts as success. Zero returns the message that the member cannot be
        ' added, possibly for lack of permission.
        If gAdd.AddGroupMembers(cnn) <> 0 Then
            Return "ok"
        Else
            Return "对象不能添加,可能没有权限!"
        End If
        Finally
            ' Runs on both return paths and closes the connection this call opened.
            If Not cnn Is Nothing Then
                cnn.Close()
            End If
        End Try
    End Function


    <Ajax.AjaxMethodAttribute(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function DelUser(ByVal gupUid As Integer, ByVal memUid As Integer) As String
        cnn = clpub.cnQuatatix
        Try
        ' Refuses to remove the current operator's own entry, so the user who is signed in cannot
        ' strip their own administrator rights.
        If ClsPub.OperationUid = memUid Then
            Return "你不能删除当前使用中的用户的管理员权限!"
        End If
        Dim gDel As New Cls_ClearGroupMembers
        gDel.GroupUid = gupUid
        gDel.MemberUid = memUid
        ' As in AddUser, a nonzero result means the membership was cleared.
        If gDel.ClearGroupMembers(cnn) <> 0 Then
            Return "ok"
        Else
            Return "对象能删除,可能没有权限!"
        End If
        Finally
            If Not cnn Is Nothing Then
                cnn.Close()
            End If
        End Try
    End Function

End Class
