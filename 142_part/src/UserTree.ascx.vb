Imports System.Data.SqlClient

''' <summary>
''' Renders a list of users as HTML and serves it both when the page loads and through Ajax search
''' calls. User rows come from Cls_GetUsers over a SQL connection obtained from UserConn.
''' SearchUserList narrows them by a keyword. oneSelect and ManySelect then turn the rows into HTML,
''' the latter adding hidden checkboxes for multi-selection. Page_Load records the current column
''' name and row filter in Session under a tab-joined key, and the Ajax entry points refuse any
''' column and filter pair not recorded there. The public fields are meant to be set before Load,
''' since Page_Load reads them to build the session key, the client handlers and the initial HTML.
''' </summary>
Public Class Control_UserTree_UserTree
    Inherits System.Web.UI.UserControl

    Protected WithEvents UserDiv As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents FindText As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Find As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents FindDiv As System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Client script placed in each row's onclick attribute. It is HTML-encoded when written,
    ''' because the attribute is delimited by single quotes.
    ''' </summary>
    Public _Onclick As String = ""
    ''' <summary>
    ''' Column whose value is shown in the grey second cell of each row. It must exist in the user
    ''' table, or the row lookup throws.
    ''' </summary>
    Public _ColName As String = "DRZW"
    Public _OneSelect As Boolean = True
    ''' <summary>
    ''' DataView row filter applied after the keyword search. Empty means no extra filtering.
    ''' </summary>
    Public _RowFilter As String = ""
    Public _FindUser As Boolean = True
    ''' <summary>
    ''' When set before Load, these rows are rendered on the server instead of running a client-side
    ''' search.
    ''' </summary>
    Public _UserDt As DataTable
    ''' <summary>
    ''' Client call that starts the first search. It is only assigned when _UserDt is Nothing, so
    ''' the page can emit it as startup script.
    ''' </summary>
    Public _LoadScript As String
    ''' <summary>
    ''' Maps DBNull to an empty string so that optional columns render as blanks instead of failing
    ''' in string concatenation.
    ''' </summary>
    Public Function GetStr(ByVal Value As Object) As String
        If IsDBNull(Value) Then
            Return ""
        Else
            Return Value.ToString
        End If
    End Function
    Public Function GetUserList() As DataTable
        ' Credentials and the connection both come from UserConn. The Finally block closes the
        ' connection even if GetUsers throws, and the exception still reaches the caller.
        Dim UserConn As GARRAVEX.UserConn.UserConn = New GARRAVEX.UserConn.UserConn
        Dim GetUsers As ZaltaTro.ClTo_G.Cls_GetUsers = New ZaltaTro.ClTo_G.Cls_GetUsers
        GetUsers.OperationUid = UserConn.UserUID
        GetUsers.Password = UserConn.UserPsw
        GetUsers.Mode = 1
        Dim SqlDBconn As SqlConnection = UserConn.GetSqlDBconn
        Dim dt As DataTable
        Try
            dt = GetUsers.GetUsers(SqlDBconn)
        Finally
            SqlDBconn.Close()
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Same query path as GetUserList, but Mode carries the given Uid and Name is set to
    ''' "MemberList".
    ''' </summary>
    Public Function GetMemberList(ByVal Uid As Integer) As DataTable
        Dim UserConn As GARRAVEX.UserConn.UserConn = New GARRAVEX.UserConn.UserConn
        Dim GetUsers As ZaltaTro.ClTo_G.Cls_GetUsers = New ZaltaTro.ClTo_G.Cls_GetUsers
        GetUsers.OperationUid = UserConn.UserUID
        GetUsers.Password = UserConn.UserPsw
        GetUsers.Mode = Uid
        GetUsers.Name = "MemberList"
        Dim SqlDBconn As SqlConnection = UserConn.GetSqlDBconn
        Dim dt As DataTable
        Try
            dt = GetUsers.GetUsers(SqlDBconn)
        Finally
            SqlDBconn.Close()
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Makes user input literal inside a DataView LIKE pattern. The wildcards * and %, and the
    ''' brackets, are wrapped in brackets, and a single quote is doubled so the string literal stays
    ''' closed. For example, a*b' becomes a[*]b''. A Nothing input yields an empty string.
    ''' </summary>
    Private Function EscapeFilterValue(ByVal Value As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In If(Value, "")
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
    ''' <summary>
    ''' Single quotes become &amp;#39; because every attribute built below is single-quoted, so a
    ''' name containing an apostrophe cannot end the attribute early.
    ''' </summary>
    Private Function EncodeHtml(ByVal Value As String) As String
        Return System.Web.HttpUtility.HtmlEncode(If(Value, "")).Replace("'", "&#39;")
    End Function
    Public Function SearchUserList(ByVal Key As String) As DataTable
        Dim AllUsers As DataTable = GetUserList()
        Dim SafeKey As String = EscapeFilterValue(Key)
        ' A row matches when any of the five columns contains the escaped key, because the key is
        ' wrapped in * on both sides.
        Dim rowFilter As String = "CName like '*" & SafeKey & "*' or Name like '*" & SafeKey & "*' or Address like '*" & SafeKey & "*' or SZBM like '*" & SafeKey & "*' or DRZW like '*" & SafeKey & "*'"
        Dim dv As DataView = New DataView(AllUsers, rowFilter, "", DataViewRowState.CurrentRows)
        ' Clone copies only the schema. Matching rows are copied in by value through ItemArray, so
        ' the result is a separate table in the view's filter order.
        Dim MatchedUsers As DataTable = AllUsers.Clone()
        For i As Integer = 0 To dv.Count - 1
            MatchedUsers.Rows.Add(dv(i).Row.ItemArray)
        Next
        Return MatchedUsers
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> Public Function GetUser(ByVal Key As String, ByVal Onclick As String, ByVal ColName As String, ByVal RowFilter As String) As String
        ' Accepts only a column and filter pair that Page_Load stored in this session. For
        ' example, ColName "DRZW" with an empty filter needs the key "UserTree", tab, "DRZW", tab,
        ' with nothing after the last tab. Any other combination returns an empty string without
        ' querying.
        If System.Web.HttpContext.Current.Session("UserTree" & vbTab & ColName & vbTab & RowFilter) Is Nothing Then Return "" '只接受本会话呈现过的列名与过滤条件
        Dim Dt As DataTable = SearchUserList(Key)
        Return oneSelect(Dt, Onclick, ColName, RowFilter)
    End Function
    ''' <summary>
    ''' Non-empty arguments overwrite the matching fields, while empty ones keep the current field
    ''' values, so later calls on the same instance inherit earlier settings.
    ''' </summary>
    Public Function oneSelect(ByVal Dt As DataTable, ByVal Onclick As String, ByVal ColName As String, ByVal RowFilter As String) As String
        If Onclick <> "" Then _Onclick = Onclick
        If ColName <> "" Then _ColName = ColName
        If RowFilter <> "" Then _RowFilter = RowFilter
        ' An empty table returns "". A filter that excludes every row also returns "", because the
        ' loop appends nothing.
        If Dt.Rows.Count = 0 Then
            Return ""
        Else
            ' Rows are ordered by department code, then WorkerID, then CName, and _RowFilter must
            ' be valid DataView filter syntax.
            Dim dv As DataView = New DataView(Dt, _RowFilter, "SZBM,WorkerID,CName Asc", DataViewRowState.CurrentRows)
            Dim OutStr As String = String.Empty
            Dim TempStr As String = String.Empty
            Dim ProjStr As String = System.Web.HttpContext.Current.Request.ApplicationPath
            Dim ViewNext As Boolean = 0
            If dv.Count <= 14 Then ViewNext = 1
            For i As Integer = 0 To dv.Count - 1
                ' Only rows with Uid above 10000 are rendered, and lower Uids are skipped
                ' silently. Each rendered row is wrapped in its own table.
                If CInt(dv(i)("Uid")) > 10000 Then
                    OutStr += "<table  border='0' cellspacing='0' cellpadding='0' width='100%' style='margin-left:0px;cursor:hand;'>"
                    Dim IsMember As Integer = CInt(dv(i)("IsMember"))
                    Dim MyUid As Integer = CInt(dv(i)("Uid"))
                    Dim CName As String = EncodeHtml(GetStr(dv(i)("CName")))
                    Dim BM As String = EncodeHtml(GetStr(dv(i)("SZBM")))
                    Dim Phone As String = EncodeHtml(GetStr(dv(i)("YDDH")))
                    ' IsMember picks both the name colour and the icon. A value of 0 gives the
                    ' default colour and Author_OK16.gif, and any other value gives blue and
                    ' Author_OK214.gif.
                    Dim IsMemberFont As String = IIf(IsMember = 0, "", "color:#0066CC;")
                    Dim OkImage As String = IIf(IsMember = 0, "<img src='" & ProjStr & "/Control/UserTree/images/Author_OK16.gif'align='baseline' />&nbsp;", "<img src='" & ProjStr & "/Control/UserTree/images/Author_OK214.gif'align='baseline' />&nbsp;")
                    OutStr += "<tr "
                    ' The row carries its data as custom attributes so the onclick script can read
                    ' them from the clicked element.
                    OutStr = OutStr + "onclick='" & EncodeHtml(_Onclick) & "' "
                    OutStr = OutStr + "IsMember='" & IsMember.ToString & "' "
                    OutStr = OutStr + "Uid='" & MyUid.ToString & "' "
                    OutStr = OutStr + "CName='" & CName & "' "
                    OutStr = OutStr + "BM='" & BM & "' "
                    OutStr = OutStr + "ZW='" & EncodeHtml(GetStr(dv(i)("DRZW"))) & "' "
                    OutStr = OutStr + "Phone='" & Phone & "' >"
                    OutStr += "<td style='width:120px;padding:0px;'>"
                    OutStr += "<div style='margin-bottom:0px; margin-top:0px;'>"
                    OutStr += OkImage
                    OutStr = OutStr + "<span style='" & IsMemberFont & "'>"
                    OutStr += CName
                    OutStr += "</span>"
                    OutStr += "</div>"
                    OutStr += "</td>"
                    OutStr += "<td style='padding:0px;'>"
                    OutStr += "<div style='margin-bottom:0px; margin-top:0px;color:#808080;'>"
                    ' Second cell shows the configured column, HTML-encoded like every other value
                    ' taken from the data.
                    OutStr += EncodeHtml(GetStr(dv(i)(_ColName))) & ""
                    OutStr += "</div>"
                    OutStr += "</td>"
                    OutStr += "</tr>"
                    OutStr += "</table>"
                End If
            Next
            Return OutStr
        End If
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> Public Function GetUserSelect(ByVal Key As String, ByVal Onclick As String, ByVal ColName As String, ByVal RowFilter As String) As String
        ' Same session check as GetUser, which keeps the multi-select search limited to column and
        ' filter pairs rendered in this session.
        If System.Web.HttpContext.Current.Session("UserTree" & vbTab & ColName & vbTab & RowFilter) Is Nothing Then Return "" '只接受本会话呈现过的列名与过滤条件
        Dim Dt As DataTable = SearchUserList(Key)
        Return ManySelect(Dt, Onclick, ColName, RowFilter)
    End Function
    ''' <summary>
    ''' Follows oneSelect's argument handling, ordering and Uid rule, but builds multi-select
    ''' markup.
    ''' </summary>
    Public Function ManySelect(ByVal Dt As DataTable, ByVal Onclick As String, ByVal ColName As String, ByVal RowFilter As String) As String
        If Onclick <> "" Then _Onclick = Onclick
        If ColName <> "" Then _ColName = ColName
        If RowFilter <> "" Then _RowFilter = RowFilter
        If Dt.Rows.Count = 0 Then
            Return ""
        Else
            Dim dv As DataView = New DataView(Dt, _RowFilter, "SZBM,WorkerID,CName Asc", DataViewRowState.CurrentRows)
            Dim OutStr As String = String.Empty
            Dim TempStr As String = String.Empty
            Dim ProjStr As String = System.Web.HttpContext.Current.Request.ApplicationPath
            Dim ViewNext As Boolean = 0
            If dv.Count <= 14 Then ViewNext = 1
            For i As Integer = 0 To dv.Count - 1
                If CInt(dv(i)("Uid")) > 10000 Then
                    OutStr += "<table  border='0' cellspacing='0' cellpadding='0' width='100%' style='margin-left:0px;cursor:hand;'>"
                    Dim IsMember As Integer = CInt(dv(i)("IsMember"))
                    Dim MyUid As Integer = CInt(dv(i)("Uid"))
                    Dim CName As String = EncodeHtml(GetStr(dv(i)("CName")))
                    Dim BM As String = EncodeHtml(GetStr(dv(i)("SZBM")))
                    Dim Phone As String = EncodeHtml(GetStr(dv(i)("YDDH")))
                    Dim IsMemberFont As String = IIf(IsMember = 0, "", "color:#0066CC;")
                    Dim OkImage As String = IIf(IsMember = 0, "<img src='" & ProjStr & "/Control/UserTree/images/Author_OK16.gif'align='baseline' style='margin-left:4px; margin-right:5px;margin-top:2px;' />&nbsp;", "<img src='" & ProjStr & "/Control/UserTree/images/Author_OK214.gif'align='baseline' style='margin-left:1px; margin-right:2px;margin-top:2px;'  />&nbsp;")
                    OutStr += "<tr "
                    ' The caller's script runs first, then SelectClick(this) with the row element.
                    OutStr = OutStr + "onclick='" & EncodeHtml(_Onclick) & ";SelectClick(this);' "
                    OutStr = OutStr + "IsMember='" & IsMember.ToString & "' "
                    OutStr = OutStr + "Uid='" & MyUid.ToString & "' "
                    OutStr = OutStr + "CName='" & CName & "' "
                    ' Attribute names here are SZBM, DRZE, Phone and YDDH, and they differ from
                    ' oneSelect's BM and ZW. Client script written for one output will not read
                    ' the other's values.
                    OutStr = OutStr + "SZBM='" & BM & "' "
                    OutStr = OutStr + "DRZE='" & EncodeHtml(GetStr(dv(i)("DRZW"))) & "' "
                    OutStr = OutStr + "Phone='" & Phone & "' "
                    OutStr = OutStr + "YDDH='" & Phone & "' >"
                    OutStr += "<td style='width:120px;padding:0px;'>"
                    OutStr += "<div style='margin-bottom:0px; margin-top:0px;'>"
                    ' Hidden checkbox with id "U" plus Uid and name ckb, so selected users can be
                    ' gathered as one ckb group by value.
                    OutStr += "<input value='" & MyUid & "' type='checkbox' name='ckb' style='display:none;' id='U" & MyUid & "' />"
                    OutStr += OkImage
                    OutStr = OutStr + "<span style='" & IsMemberFont & "'>"
                    OutStr += CName
                    OutStr += "</span>"
                    OutStr += "</div>"
                    OutStr += "</td>"
                    OutStr += "<td style='padding:0px;'>"
                    OutStr += "<div style='margin-bottom:0px; margin-top:0px;color:#808080;'>"
                    OutStr += EncodeHtml(GetStr(dv(i)(_ColName))) & ""
                    OutStr += "</div>"
                    OutStr += "</td>"
                    OutStr += "</tr>"
                    OutStr += "</table>"
                End If
            Next
            Return OutStr
        End If
    End Function
    ''' <summary>
    ''' The Ajax type registration and the session key must be in place before the client calls
    ''' GetUser or GetUserSelect.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Ajax.Utility.RegisterTypeForAjax(GetType(Control_UserTree_UserTree))
        ' Stores the column and filter of this render so that the Ajax methods accept them when
        ' the client sends them back during a search.
        Session("UserTree" & vbTab & _ColName & vbTab & _RowFilter) = True '客户端查找时回传的列名与过滤条件
        ' The search button and the Enter key in the text box both call the client function named
        ' after this control's ClientID, passing the current text.
        Find.Attributes.Add("onclick", Me.ClientID & "_SearUser(document.getElementById('" & FindText.ClientID & "').value);")
        FindText.Attributes.Add("onkeydown", "if(event.keyCode==13){" & Me.ClientID & "_SearUser(document.getElementById('" & FindText.ClientID & "').value);}")
        If _UserDt IsNot Nothing Then
            UserDiv.InnerHtml = oneSelect(_UserDt, _Onclick, _ColName, _RowFilter)
        Else
            _LoadScript = Me.ClientID & "_SearUser(document.getElementById('" & FindText.ClientID & "').value);"
        End If
        ' With _FindUser False the search area is hidden, but the handlers above stay attached.
        If Not _FindUser Then FindDiv.Attributes.CssStyle.Add("display", "none")
    End Sub

End Class
