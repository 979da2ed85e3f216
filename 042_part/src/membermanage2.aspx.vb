Imports ZaltaTro

''' <summary>
''' Runs a page for managing group membership. On first load it fills a drop-down with groups, each
''' item valued by the group's Uid, and wires the drop-down's change event to client script. Client
''' script calls the Ajax methods. GetUser renders up to 50 rows, fetched through SearchUserList, as
''' an HTML table. Those rows are either the group's members whose CName contains a key or, for
''' "AllUsrDIV", users not among those members. AddUser and DelUser change membership and return
''' "ok" or a message. Each of these methods stores its connection in cnn, and Page_Unload closes
''' cnn when it is set.
''' </summary>
Public Class UserManager_MemberManage2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Public Sub New()
    End Sub

    Protected WithEvents GroupList As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents FormGM As Global.System.Web.UI.HtmlControls.HtmlForm

    Dim clpub As New ClsPub

    Dim cnn As SqlClient.SqlConnection
    Dim gUsr As New ClTo_G.Cls_GetUsers
    Dim Gdb As DataTable

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Me.Context.Profile
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registers this page type so the methods marked with AjaxMethod can be called from client
        ' script.
        Ajax.Utility.RegisterTypeForAjax(GetType(UserManager_MemberManage2))


        ' The group query runs on every request, postbacks included, but the list is filled only
        ' on the first load.
        cnn = clpub.cnQuatatix
        gUsr.Mode = 4
        Gdb = gUsr.GetUsers(cnn)

        If Not Me.Page.IsPostBack Then

            Dim i As Short, j As Short

            With GroupList
                Dim GDiv As String

                For i = 0 To Gdb.Rows.Count - 1
                    ' A null or empty Description adds no bracketed suffix. For example, CName
                    ' "Sales", Name "sales" and Description "East" give "Sales  (sales)  [East]",
                    ' while an empty Description gives "Sales  (sales)".
                    If IsDBNull(Gdb.Rows(i)("Description")) Then
                        GDiv = ""
                    ElseIf Gdb.Rows(i)("Description") = "" Then
                        GDiv = ""
                    Else
                        GDiv = "  [" & Gdb.Rows(i)("Description") & "]"
                    End If

                    .Items.Add(Gdb.Rows(i)("CName") & "  (" & Gdb.Rows(i)("Name") & ")" & GDiv)

                    j = .Items.Count - 1
                    ' The item value is the group Uid, which the onchange handler passes to
                    ' GroupChange.
                    .Items(j).Value = Gdb.Rows(i)("Uid")
                Next i
            End With

            With GroupList.Attributes
                .Add("onchange", "javascript:GroupChange(this.value)")
            End With

        End If

    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        ' Only closes a connection if some method has set cnn during this request.
        If cnn IsNot Nothing Then
            cnn.Close()
        End If
    End Sub

    Private Shared Function HtmlText(ByVal s As String) As String
        ' Attribute values in GetUser are wrapped in single quotes, so any single quote left after
        ' HTML encoding becomes &#39; and cannot end the attribute early.
        Return System.Web.HttpUtility.HtmlEncode(s).Replace("'", "&#39;")
    End Function

    Public Function SearchUserList(ByVal Key As String, ByVal mUid As Integer, ByVal nDIV As String) As DataTable
        cnn = clpub.cnQuatatix
        Dim gLst As New ClTo_G.Cls_GetGroupMembers
        gLst.GroupUid = mUid

        Gdb = gLst.GetGroupMembers(cnn)
        ' The pattern keeps only members whose CName contains Key, with its quotes doubled; every
        ' other row is removed. An empty Key gives '**', so no row is removed.
        Dim rArr As DataRow() = Gdb.Select("CName not like '*" & Replace(Key, "'", "''") & "*'")
        Dim k As Short
        For k = 0 To rArr.Length - 1
            Gdb.Rows.Remove(rArr(k))
        Next
        Gdb.AcceptChanges()

        ' For "AllUsrDIV" the result is the user search minus every remaining member, matched by
        ' Uid, so users already in the group are not offered again.
        If nDIV = "AllUsrDIV" Then
            gUsr.Mode = IIf(Key = "", 2, 0)
            gUsr.Name = IIf(Key = "", "", "%" & Key & "%")
            Dim uDB As DataTable = gUsr.GetUsers(cnn)

            Dim i As Short

            For i = 0 To Gdb.Rows.Count - 1
                rArr = uDB.Select("Uid=" & Gdb.Rows(i)("Uid"))
                If rArr.Length > 0 Then
                    uDB.Rows.Remove(rArr(0))
                End If
            Next i
            uDB.AcceptChanges()
            SearchUserList = uDB
        Else
            ' Adds empty columns so that GetUser's sort on SZBM and its reads of SZBM, YDDH and
            ' DRZW find a column. Column lookup ignores case when no name matches exactly.
            Gdb.Columns.Add("szbm")
            Gdb.Columns.Add("yddh")
            Gdb.Columns.Add("drzw")
            SearchUserList = Gdb
        End If

        cnn.Close()
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetUser(ByVal Key As String, ByVal mUid As Integer, ByVal nDIV As String) As String

        Dim tmpFind As String = ""
        ' An empty filter keeps every row and only applies the SZBM-then-CName sort.
        Dim Udb() As DataRow = Me.SearchUserList(Key, mUid, nDIV).Select(tmpFind, "SZBM,CName Asc")


        Dim Sb As New System.Text.StringBuilder("<table  border='0' cellspacing='0' cellpadding='0' width='100%' style='font-size:12px'>")

        Dim i As Integer

        ' With no rows the upper bound is -1 and the loop body never runs.
        For i = 0 To IIf(Udb.Length > 50, 49, Udb.Length - 1)   '只取50个显示

            ' Rows with Uid at or below 10000 are skipped but still use up one of the 50 slots.
            If CInt(Udb(i)("Uid")) > 10000 Then
                Dim IsMem As Integer = CInt(Udb(i)("IsMember"))
                Dim nId As Integer = CInt(Udb(i)("Uid"))
                Dim nCname As String = HtmlText(CStr(Udb(i)("CName")))
                Dim Szbm As String = HtmlText(clpub.TrimNullEmpty(Udb(i)("SZBM"), ""))
                Dim nYddh As String = HtmlText(clpub.TrimNullEmpty(Udb(i)("YDDH"), ""))
                Dim groupStyle As String = IIf(IsMem = 0, "", "color:#0066CC;")
                Dim imgTx As String = IIf(IsMem = 0, "<img src='images/Author_OK.gif'/>&nbsp;", "<img src='images/Author_OK2.gif'/>&nbsp;")

                Sb.Append("<tr onmouseover='MVItem(this);'")
                Sb.Append("onmouseout='MOItem(this);'")
                ' Double-clicking a row in "MemberDIV" calls fDel; in any other list it calls
                ' fAdd.
                Sb.Append("ondblclick=" & IIf(nDIV = "MemberDIV", "fDel() ", "fAdd() "))
                Sb.Append("onclick='HLItem(this);'")
                ' These attributes carry the row's data for the client handlers, and every text
                ' value is encoded through HtmlText.
                Sb.Append("IsMember='" & IsMem.ToString & "' ")
                Sb.Append("Uid='" & nId.ToString & "' ")
                Sb.Append("CName='" & nCname & "' ")
                Sb.Append("BM='" & Szbm & "' ")
                Sb.Append("ZW='" & HtmlText(clpub.TrimNullEmpty(Udb(i)("DRZW"), "")) & "' ")
                Sb.Append("Phone='" & nYddh & "' >")

                Sb.Append("<td width=50%>")
                Sb.Append("<div style='margin-bottom:2px; margin-top:2px;margin-left:2px'>")
                Sb.Append(imgTx)
                Sb.Append("<span style='" & groupStyle & "'>")
                Sb.Append(nCname)
                Sb.Append("<br>" & nYddh.ToString & "")
                Sb.Append("</span>")
                Sb.Append("</div>")
                Sb.Append("</td>")

                Sb.Append("<td width=50%>")
                Sb.Append("<div style='margin-bottom:2px; margin-top:2px;color:#808080;'>")
                Sb.Append(Szbm)
                Sb.Append("<br>" & HtmlText(clpub.TrimNullEmpty(Udb(i)("DRZW"), "")))
                Sb.Append("</div></td></tr>")
                Sb.Append("<tr><td colspan='2' hight='1' align='center'><img src='images/indexin_33.jpg' ></img></td></tr>")

            End If

        Next i
        Sb.Append("</table>")

        GetUser = Sb.ToString


    End Function


    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function AddUser(ByVal gupUid As Integer, ByVal memUid As Integer) As String
        cnn = clpub.cnQuatatix

        Dim aUser As New ClTo_A.Cls_AddGroupMembers
        aUser.GroupUid = gupUid
        aUser.MemberUid = memUid
        ' A nonzero result means success. Otherwise the fixed message string is returned for the
        ' client to show.
        If aUser.AddGroupMembers(cnn) <> 0 Then
            AddUser = "ok"
        Else
            AddUser = "对象不能添加,可能没有权限或不允许循环包含!"
        End If
        cnn.Close()
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function DelUser(ByVal gupUid As Integer, ByVal memUid As Integer) As String
        cnn = clpub.cnQuatatix

        Dim cUsr As New ClTo_C.Cls_ClearGroupMembers
        cUsr.GroupUid = gupUid
        cUsr.MemberUid = memUid
        ' Same result convention as AddUser: nonzero returns "ok", anything else returns the
        ' message.
        If cUsr.ClearGroupMembers(cnn) <> 0 Then
            DelUser = "ok"
        Else
            DelUser = "对象不能删除,可能没有权限!"
        End If
        cnn.Close()

    End Function

End Class
