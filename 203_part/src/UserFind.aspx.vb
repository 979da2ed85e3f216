' Serves a user-lookup page: on first load it fills two drop-down lists from the full user set,
' and a client-callable method returns an HTML table of matching users. GetUser calls
' SearchUserList, which reads users through gUsr over a connection from clpub, then filters those
' rows in memory by the two drop-down values and sorts them. Each kept row becomes a table row
' whose attributes carry the user fields for client script, with every value passed through
' HtmlText. The field cnn is reassigned on each read and closed once the data is back.
Imports System.Data.SqlClient
Public Class UserManager_UserFind2
    Inherits System.Web.UI.Page


#Region " Web Form 设计器生成的代码 "


    Protected WithEvents cmdBuMen As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmdZiMu As System.Web.UI.WebControls.DropDownList
    Protected WithEvents FrmUserFind As System.Web.UI.HtmlControls.HtmlForm

#End Region
    Dim clpub As ClsPub = New ClsPub
    Dim gUsr As ZaltaTro.ClTo_G.Cls_GetUsers = New ZaltaTro.ClTo_G.Cls_GetUsers
    Dim cnn As SqlConnection

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Registration runs on every load, postbacks included, so the page always carries the
        ' client proxy for GetUser.
        Ajax.Utility.RegisterTypeForAjax(GetType(UserManager_UserFind2))
        If Not (Page.IsPostBack) Then
            cnn = clpub.cnQuatatix
            gUsr.Mode = 2 '获得所有用户信息
            gUsr.Name = ""
            Dim dt As DataTable = Nothing
            dt = gUsr.GetUsers(cnn)
            Dim i As Int16, str As String
            With Me.cmdBuMen
                For i = 0 To dt.Rows.Count - 1
                    ' DBNull becomes an empty string here, so the check below skips both null and
                    ' empty values; FindByText keeps each value once, in first-seen row order.
                    str = IIf(IsDBNull(dt.Rows(i).Item("SZBM")), "", dt.Rows(i).Item("SZBM"))
                    If str <> "" And .Items.FindByText(str) Is Nothing Then
                        .Items.Add(dt.Rows(i).Item("SZBM"))
                    End If
                Next

                ' The blank item is added last and selected, so the list starts with no filter
                ' value.
                .Items.Add("")
                .SelectedIndex = .Items.Count - 1
                .Attributes.Add("onchange", "javascript:cmdChange()")

            End With

            With Me.cmdZiMu
                For i = 0 To dt.Rows.Count - 1
                    str = IIf(IsDBNull(dt.Rows(i).Item("DRZW")), "", dt.Rows(i).Item("DRZW"))
                    If str <> "" And .Items.FindByText(str) Is Nothing Then
                        .Items.Add(dt.Rows(i).Item("DRZW"))
                    End If
                Next

                .Items.Add("")
                .SelectedIndex = .Items.Count - 1
                .Attributes.Add("onchange", "javascript:cmdChange()")

            End With
            ' The connection is closed only on the first load; an exception while filling the
            ' lists skips this close.
            dt.Dispose()
            cnn.Close()

        End If
    End Sub
    Public Function SearchUserList(ByVal Key As String) As DataTable
        cnn = clpub.cnQuatatix
        Dim dt As DataTable = Nothing
        Try
            ' An empty key keeps the mode used at page load; otherwise the key is wrapped in %
            ' signs on both sides.
            gUsr.Mode = IIf(Key = "", 2, 0) '模糊查询
            gUsr.Name = IIf(Key = "", "", "%" & Key & "%") '关键字
            dt = gUsr.GetUsers(cnn)
        Finally
            ' Finally closes the connection even when GetUsers throws, and the exception still
            ' propagates.
            cnn.Close()
        End Try
        Return dt
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
   Public Function GetUser(ByVal Key As String, ByVal keyBm As String, ByVal keyZm As String) As String

        Dim UsrText As String = ""
        If keyBm <> "" Then
            ' Quotes are doubled so the value stays a single literal in the DataTable.Select
            ' expression; with both values empty the filter is "" and Select keeps every row.
            UsrText = "SZBM='" & keyBm.Replace("'", "''") & "'"
        End If
        If keyZm <> "" Then
            If UsrText <> "" Then
                UsrText = UsrText & " and DRZW='" & keyZm.Replace("'", "''") & "'"
            Else
                UsrText = "DRZW='" & keyZm.Replace("'", "''") & "'"
            End If
        End If
        ' For example, department "A" and "B" in the second list give the filter SZBM='A' and
        ' DRZW='B', sorted by SZBM and then by CName.
        Dim dr As DataRow() = SearchUserList(Key).Select(UsrText, "SZBM,CName Asc")

        ' Caps output at 50 rows: 80 matches give 49, so indices 0 to 49; 30 matches give 29, so
        ' all 30; none gives -1 and the loop does not run.
        Dim iCount As Integer = IIf(dr.Length > 50, 49, dr.Length - 1)
        Dim i As Integer
        Dim sb As New Text.StringBuilder("<table  border='0' cellspacing='0' cellpadding='0' width='100%' style='font-size:12px'>")
        Dim CName As String, DeptText As String
        Dim IsMember As Integer
        Dim FontStyle As String, BorderImage As String
        Dim Phone As String, Uid As Integer

        For i = 0 To iCount
            ' Rows with Uid of 10000 or less are skipped but still count toward the 50-row cap, so
            ' fewer rows can be rendered.
            If dr(i).Item("Uid") > 10000 Then
                IsMember = dr(i).Item("IsMember")
                Uid = dr(i).Item("Uid")
                CName = HtmlText(dr(i).Item("CName"))
                DeptText = HtmlText(clpub.TrimNullEmpty(dr(i).Item("SZBM"), ""))
                Phone = HtmlText(clpub.TrimNullEmpty(dr(i).Item("YDDH"), ""))
                '获取不同状态时的前景色
                FontStyle = IIf(IsMember = 0, "", "color:#0066CC;")
                '获取不同状态时的图标
                BorderImage = IIf(IsMember = 0, "<img src='images/Author_OK.gif'/>&nbsp;", "<img src='images/Author_OK2.gif'/>&nbsp;")
                '添加行
                sb.Append("<tr onmouseover='MVItem(this);'")
                sb.Append("onmouseout='MOItem(this);'")
                sb.Append("onclick='HLItem(this);'")
                ' Values are written into single-quoted attributes, which is why HtmlText also
                ' escapes apostrophes.
                sb.Append("IsMember='" & IsMember.ToString & "' ")
                sb.Append("Uid='" & Uid.ToString & "' ")
                sb.Append("CName='" & CName & "' ")
                sb.Append("BM='" & DeptText & "' ")
                sb.Append("ZW='" & HtmlText(clpub.TrimNullEmpty(dr(i).Item("DRZW"), "")) & "' ")
                sb.Append("Phone='" & Phone & "' >")
                '姓名
                sb.Append("<td width=50%>")
                sb.Append("<div style='margin-bottom:2px; margin-top:2px;margin-left:2px'>")
                sb.Append(BorderImage)
                sb.Append("<span style='" & FontStyle & "'>")
                sb.Append(CName) '姓名
                sb.Append("<br>" & Phone.ToString & "") '小灵通
                sb.Append("</span>")
                sb.Append("</div>")
                sb.Append("</td>")
                '部门
                sb.Append("<td width=50%>")
                sb.Append("<div style='margin-bottom:2px; margin-top:2px;color:#808080;'>")
                sb.Append(DeptText)
                sb.Append("<br>" & HtmlText(clpub.TrimNullEmpty(dr(i).Item("DRZW"), "")))
                sb.Append("</div></td></tr>")

                '分隔符
                sb.Append("<tr><td colspan='2' hight='1' align='center'><img src='images/indexin_33.jpg' ></img></td></tr>")
            End If
        Next

        sb.Append("</table>")
        GetUser = sb.ToString
    End Function

    ''' <summary>
    ''' Returns "" for Nothing or DBNull; otherwise HTML-encodes the text and then turns any
    ''' remaining single quote into &amp;#39;, so the value cannot close a single-quoted attribute.
    ''' </summary>
    Private Shared Function HtmlText(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Dim encoded As String = System.Web.HttpUtility.HtmlEncode(value.ToString())
        If encoded Is Nothing Then Return ""
        Return encoded.Replace("'", "&#39;")
    End Function

End Class
