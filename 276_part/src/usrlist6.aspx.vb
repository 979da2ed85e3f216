Imports System.Data.SqlClient
Imports System.Text
Imports ZaltaTro.ClTo_G
Imports Ajax
Imports ZaltaTro.ClTo_A

Partial Class UserManager_usrlist6
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared by the methods below: clpub supplies connections and null trimming, each call to
    ''' SearchUserList or AddUser puts a new connection in cnn, and gUsr keeps whatever Mode and
    ''' Name were set last.
    ''' </summary>
    Dim clpub As New ClsPub()
    Dim cnn As SqlConnection
    Dim gUsr As New ZaltaTro.ClTo_G.Cls_GetUsers()
    Dim Gdb As DataTable

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Utility.RegisterTypeForAjax(GetType(UserManager_usrlist6))
        ' A missing type becomes "" through the concatenation, so ToLower cannot fail. "author"
        ' keeps only IsMember=0 rows and "group" keeps only IsMember=1 rows; any other value
        ' leaves the filter empty, so every row is shown.
        Dim _type As String = Request.QueryString("type")
        Dim _rowFilter As String = ""
        Select Case ("" & _type).ToLower
            Case "author"
                _rowFilter = "IsMember=0"
            Case "group"
                _rowFilter = "IsMember=1"
        End Select
        UserTree1._OneSelect = True
        UserTree1._RowFilter = _rowFilter
        ' Clicking a tree node passes window.dialogArguments, the node's Uid and its CName to the
        ' client function fAdd.
        UserTree1._Onclick = "fAdd(window.dialogArguments,this.Uid,this.CName);"
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload

    End Sub

    ''' <summary>
    ''' An empty Key sets Mode 2 and Name ""; any other Key sets Mode 0 and wraps Name in % signs,
    ''' so "li" becomes "%li%". The connection is closed in Finally even when GetUsers throws, and a
    ''' Nothing result is replaced by an empty table before it is returned.
    ''' </summary>
    Public Function SearchUserList(ByVal Key As String) As DataTable
        cnn = clpub.cnQuatatix()
        Dim Gdb As New DataTable()
        gUsr.Mode = IIf(Key = "", 2, 0)
        gUsr.Name = IIf(Key = "", "", "%" & Key & "%")

        Try
            Gdb = gUsr.GetUsers(cnn)
        Finally
            cnn.Close()
        End Try


        If Gdb Is Nothing Then
            Gdb = New DataTable()
        End If

        Return Gdb

    End Function

    <AjaxMethodAttribute(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetUser(ByVal Key As String, ByVal type As String) As String

        Dim _rowFilter As String = ""
        ' Unlike Page_Load, nothing here turns a Nothing type into "", so callers must pass a
        ' string.
        Select Case type.ToLower
            Case "author"
                _rowFilter = "IsMember=0"
            Case "group"
                _rowFilter = "IsMember=1"
        End Select
        ' Matching rows are sorted by SZBM and then by CName, both ascending.
        Dim foundRows As DataRow() = SearchUserList(Key).Select(_rowFilter, "SZBM,CName Asc")

        Dim html As New System.Text.StringBuilder("<table  border='0' cellspacing='0' cellpadding='0' width='100%' style='font-size:12px'>")

        Dim i As Integer
        ' At most the first 50 rows are examined. With 120 rows the loop runs 0 To 49, and with no
        ' rows it runs 0 To -1 and does nothing. Rows with Uid 10000 or less are skipped but still
        ' use up a place, so fewer than 50 rows may be rendered.
        For i = 0 To IIf(foundRows.Length > 50, 49, foundRows.Length - 1)
            If CInt(foundRows(i)("Uid")) > 10000 Then

                Dim _IsMember As Integer = foundRows(i)("IsMember")
                Dim _Uid As Integer = foundRows(i)("Uid")
                Dim _CName As String = foundRows(i)("CName")
                Dim _BM As String = clpub.TrimNullEmpty(foundRows(i)("SZBM"), "")
                Dim _Phone As String = clpub.TrimNullEmpty(foundRows(i)("YDDH"), "")
                Dim _Style As String = IIf(_IsMember = 0, "", "color:#0066CC;")
                Dim _img As String = IIf(_IsMember = 0, "<img src='images/Author_OK.gif'/>&nbsp;", "<img src='images/Author_OK2.gif'/>&nbsp;")
                '将一条用户的信息写入字符串
                html.Append("<tr onmouseover='MVItem(this);'")
                html.Append("onmouseout='MOItem(this);'")
                ' CName sits in a JavaScript string inside a single-quoted attribute, so it is
                ' JavaScript-escaped first and then HTML-encoded.
                html.Append("ondblclick='fAdd(window.dialogArguments,""" & _Uid.ToString & """,""" & HtmlAttr(JsString(_CName)) & """)'")
                html.Append("onclick='HLItem(this);'")
                ' These custom attributes carry the row's data in the markup, where client script
                ' can read it.
                html.Append("IsMember='" & _IsMember.ToString & "' ")
                html.Append("Uid='" & _Uid.ToString & "' ")
                html.Append("CName='" & HtmlAttr(_CName) & "' ")
                html.Append("BM='" & HtmlAttr(_BM) & "' ")
                html.Append("ZW='" & HtmlAttr(clpub.TrimNullEmpty(foundRows(i)("DRZW"), "")) & "' ")
                html.Append("Phone='" & HtmlAttr(_Phone) & "' >")
                html.Append("<td width=50%>")
                html.Append("<div style='margin-bottom:2px; margin-top:2px;margin-left:2px'>")
                html.Append(_img)
                html.Append("<span style='" & _Style & "'>")
                html.Append(HtmlAttr(_CName))
                html.Append("<br>" & HtmlAttr(_Phone.ToString()) & "")
                html.Append("</span>")
                html.Append("</div>")
                html.Append("</td>")
                html.Append("<td width=50%>")
                html.Append("<div style='margin-bottom:2px; margin-top:2px;color:#808080;'>")
                html.Append(HtmlAttr(_BM))
                html.Append("<br>" & HtmlAttr(clpub.TrimNullEmpty(foundRows(i)("DRZW"), "")))
                html.Append("</div></td></tr>")
                ' Every rendered user is followed by a separator row that holds an image.
                html.Append("<tr><td colspan='2' hight='1' align='center'><img src='images/indexin_33.jpg' ></img></td></tr>")
            End If

        Next


        html.Append("</table>")
        Return html.ToString()

    End Function

    ''' <summary>
    ''' AddGroupMembers decides the outcome: a nonzero result returns "ok", and zero returns the
    ''' Chinese message saying the object cannot be added and permission may be missing.
    ''' </summary>
    <AjaxMethodAttribute(HttpSessionStateRequirement.ReadWrite)> _
    Public Function AddUser(ByVal gupUid As Integer, ByVal memUid As Integer) As String
        cnn = clpub.cnQuatatix()
        Dim cls As New Cls_AddGroupMembers()
        cls.GroupUid = gupUid
        cls.MemberUid = memUid
        Dim i As Integer = cls.AddGroupMembers(cnn)
        cnn.Close()
        If i <> 0 Then
            Return "ok"
        Else
            Return "对象不能添加,可能没有权限!"
        End If

    End Function

    ''' <summary>
    ''' HtmlEncode is followed by turning ' into &amp;#39;, so the result can go inside the
    ''' single-quoted attributes this page builds.
    ''' </summary>
    Private Shared Function HtmlAttr(ByVal s As String) As String
        Return System.Web.HttpUtility.HtmlEncode(s).Replace("'", "&#39;")
    End Function

    Private Shared Function JsString(ByVal s As String) As String
        Dim sb As New StringBuilder()
        If s Is Nothing Then Return ""
        For Each c As Char In s
            Select Case c
                Case "\"c
                    sb.Append("\\")
                Case """"c
                    sb.Append("\""")
                Case "'"c
                    sb.Append("\'")
                Case Else
                    If AscW(c) < 32 OrElse c = "<"c OrElse c = ">"c OrElse c = "&"c Then
                        sb.Append("\u" & AscW(c).ToString("x4"))
                    Else
                        sb.Append(c)
                    End If
            End Select
        Next
        Return sb.ToString()
    End Function

End Class
