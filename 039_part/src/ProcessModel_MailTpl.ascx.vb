Imports System.Data.SqlClient
Imports ZaltaTro
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_D

Partial Public Class ProcessMail_MailTpl
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' The numeric values matter because GetTableList receives a plain Integer from the client and
    ''' compares it against them. So 0 selects the editable list and 1 selects the read-only list.
    ''' </summary>
    Enum ListModes
        EditList = 0
        ViewList = 1
    End Enum

#Region "公共属性"
    ''' <summary>
    ''' Defaults to the editable list when the hosting page sets nothing.
    ''' </summary>
    Private _ListMode As ListModes = ListModes.EditList
    Public Property ListMode() As ListModes
        Get
            Return _ListMode
        End Get
        Set(ByVal value As ListModes)
            _ListMode = value
        End Set
    End Property

    Private _JavaScript_ClickSubject As String
    Public Property JavaScript_ClickSubject() As String
        Get
            Return _JavaScript_ClickSubject
        End Get
        Set(ByVal value As String)
            _JavaScript_ClickSubject = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to "auto", which leaves the height to the content unless the host sets a CSS
    ''' length.
    ''' </summary>
    Private _Style_Height As String = "auto"
    Public Property Style_Height() As String
        Get
            Return _Style_Height
        End Get
        Set(ByVal value As String)
            _Style_Height = value
        End Set
    End Property

#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registering the type lets client script call the methods marked AjaxMethod. Without it,
        ' browser calls to GetTableList and DelMailTpl have nothing to reach.
        Ajax.Utility.RegisterTypeForAjax(GetType(ProcessMail_MailTpl))
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetTableList(ByVal Mode As Integer) As String
        Select Case Mode
            Case ListModes.EditList
                Return EditListTable()
            Case ListModes.ViewList
                Return ViewListTable()
            Case Else
                Return "传入的参数不正确!"
        End Select
    End Function

    Private Function EditListTable() As String
        ' The value is passed unchanged as Para to Cls_GetProcessModel. The editable list asks
        ' with 5 and the read-only list with 1.
        Dim Dt As DataTable = GetMailTplDt(5)
        ' Rows are split by the prop column into three groups (0, 1, 2), rendered in that order
        ' under their own heading rows. A row with any other prop value appears in no group, and
        ' an empty group still shows its heading.
        Dim ComDr() As DataRow = Dt.Select("prop=0")
        Dim GroupDr() As DataRow = Dt.Select("prop=1")
        Dim PeopleDr() As DataRow = Dt.Select("prop=2")
        Dim htStr_Table As New System.Text.StringBuilder
        ' The visible header is its own table placed before the tbodyDiv container, so the body
        ' table below can be styled separately from it.
        htStr_Table.AppendLine("<table border=""0"" cellspacing=""0"" cellpadding=""4""  class=""sort-table"">")
        htStr_Table.AppendLine("<thead>")
        htStr_Table.AppendLine("<tr style=""background-color: #F4F4F4;"">")
        htStr_Table.AppendLine("<td width=""50%"">模板名称</td>")
        htStr_Table.AppendLine("<td width=""20%"">使用人群</td>")
        htStr_Table.AppendLine("<td width=""10%"">创建者</td>")
        htStr_Table.AppendLine("<td width=""40%"" align=""center"" >-</td>")
        htStr_Table.AppendLine("</tr>")
        htStr_Table.AppendLine("</thead>")
        htStr_Table.AppendLine("</table>")

        htStr_Table.AppendLine("<div class=""tbodyDiv"">")
        htStr_Table.AppendLine("<table border=""0"" cellspacing=""0"" cellpadding=""4""  class=""sort-table"">")
        htStr_Table.AppendLine("<thead>")
        ' This hidden header row repeats the widths of the visible header, so the body table's
        ' columns line up with the header table above it.
        htStr_Table.AppendLine("<tr style=""display:none;"">")
        htStr_Table.AppendLine("<td width=""50%""></td>") '模板名称
        htStr_Table.AppendLine("<td width=""20%""></td>") '使用人群
        htStr_Table.AppendLine("<td width=""10%""></td>") '创建者
        htStr_Table.AppendLine("<td width=""40%""></td>") '操作
        htStr_Table.AppendLine("</tr>")
        htStr_Table.AppendLine("</thead>")
        htStr_Table.AppendLine("<tbody>")
        htStr_Table.AppendLine("<tr>")
        htStr_Table.AppendLine("<td colspan=""4"" style=""background:#FFF;color:#3366CC;font-weight:bold;"">" & _
            " + 公共模板</td>")
        htStr_Table.AppendLine("</tr>")
        For Each dr As DataRow In ComDr
            htStr_Table.AppendLine(EditListTable_Row(dr))
        Next
        htStr_Table.AppendLine("<tr>")
        htStr_Table.AppendLine("<td colspan=""4"" style=""background:#FFF;color:#3366CC;font-weight:bold;"">" & _
            " + 组模板</td>")
        htStr_Table.AppendLine("</tr>")
        For Each dr As DataRow In GroupDr
            htStr_Table.AppendLine(EditListTable_Row(dr))
        Next
        htStr_Table.AppendLine("<tr>")
        htStr_Table.AppendLine("<td colspan=""4"" style=""background:#FFF;color:#3366CC;font-weight:bold;"">" & _
            " + 个人模板</td>")
        htStr_Table.AppendLine("</tr>")
        For Each dr As DataRow In PeopleDr
            htStr_Table.AppendLine(EditListTable_Row(dr))
        Next
        htStr_Table.AppendLine("</tbody>")
        htStr_Table.AppendLine("</table>")
        htStr_Table.AppendLine("</div>")
        Return htStr_Table.ToString()
    End Function
    Private Function EditListTable_Row(ByVal Dr As DataRow) As String
        '编辑：当前登陆用户是管理员或创建者，才能编辑，否则禁用操作按钮
        Dim UserCon As New GARRAVEX.UserConn.UserConn
        ' A new UserConn is created for every row, so the administrator check runs once per
        ' template rendered.
        Dim IsAdminUser As Boolean = UserCon.IsAdmin
        ' This is a late-bound comparison of the row's creator ID with the logged-in user's ID. A
        ' match gives the same edit and delete rights on this row as being an administrator.
        Dim IsAuthor As Boolean = (Dr("PMuid") = UserCon.UserUID)
        Dim IsDelAndEditAuth As Boolean = IsAdminUser Or IsAuthor

        Dim ht_str As New System.Text.StringBuilder
        ht_str.AppendLine("<tr>")
        ht_str.AppendLine("<td><img src=""Images/WebImg.gif"" align=""absmiddle"" />")
        ' Subject, UIDName and PMmName are HTML-encoded before output. PMID is placed directly
        ' into the ClickSubject call, and the page script must define both ClickSubject and
        ' SubjectOnClick.
        ht_str.AppendLine("<a href=""javascript:ClickSubject(" & Dr("PMID") & ")"" onclick=""SubjectOnClick(this);"">" & System.Web.HttpUtility.HtmlEncode(Dr("Subject").ToString) & "</a></td>")
        ht_str.AppendLine("<td>" & System.Web.HttpUtility.HtmlEncode(Dr("UIDName").ToString()) & "</td>")
        ht_str.AppendLine("<td>" & System.Web.HttpUtility.HtmlEncode(Dr("PMmName").ToString()) & "</td>")
        ht_str.AppendLine("<td align=""center"" >")
        ' Users without rights still get both links, rendered as disabled placeholders pointing at
        ' "#". This keeps the same cell content on every row.
        If IsDelAndEditAuth Then
            ' The edit page opens in a new window with type=edit and the template's PMID. Deletion
            ' goes through a client-side DelTpl call with the same PMID.
            ht_str.AppendLine("<a href=""ProcessModel_Edit.aspx?type=edit&pmid=" & Dr("PMID") & """ target=""_blank"">修改</a> ")
            ht_str.AppendLine("<a href=""javascript:DelTpl(" & Dr("PMID") & ")"">删除</a>")
        Else
            ht_str.AppendLine("<a href=""#"" disabled=""disabled"">修改</a>")
            ht_str.AppendLine("<a href=""#"" disabled=""disabled"">删除</a>")
        End If
        ht_str.AppendLine("</td>")
        ht_str.AppendLine("</tr>")
        Return ht_str.ToString()
    End Function

    Private Function ViewListTable() As String
        ' Uses the same three-group layout as EditListTable, but with three columns and no action
        ' cell. For that reason the heading rows span 3 instead of 4.
        Dim Dt As DataTable = GetMailTplDt(1)
        Dim ComDr() As DataRow = Dt.Select("prop=0")
        Dim GroupDr() As DataRow = Dt.Select("prop=1")
        Dim PeopleDr() As DataRow = Dt.Select("prop=2")
        Dim ht_str As New System.Text.StringBuilder
        ht_str.AppendLine("<table border=""0"" cellspacing=""0"" cellpadding=""4""  class=""sort-table"">")
        ht_str.AppendLine("<thead>")
        ht_str.AppendLine("<tr style=""background-color: #F4F4F4;"">")
        ht_str.AppendLine("<td width=""60%"">模板名称</td>")
        ht_str.AppendLine("<td width=""20%"">使用人群</td>")
        ht_str.AppendLine("<td width=""20%"">创建者</td>")
        ht_str.AppendLine("</tr>")
        ht_str.AppendLine("</thead>")
        ht_str.AppendLine("</table>")
        ht_str.AppendLine("<div class=""tbodyDiv"">")
        ht_str.AppendLine("<table border=""0"" cellspacing=""0"" cellpadding=""4""  class=""sort-table"">")
        ht_str.AppendLine("<thead>")
        ht_str.AppendLine("<tr style=""display:none;"">")
        ht_str.AppendLine("<td width=""60%""></td>") '模板名称
        ht_str.AppendLine("<td width=""20%""></td>") '使用人群
        ht_str.AppendLine("<td width=""20%""></td>") '创建者
        ht_str.AppendLine("</tr>")
        ht_str.AppendLine("</thead>")
        ht_str.AppendLine("<tbody>")
        ht_str.AppendLine("<tr>")
        ht_str.AppendLine("<td colspan=""3"" style=""background:#FFF;color:#3366CC;font-weight:bold;"">" & _
            " + 公共模板</td>")
        ht_str.AppendLine("</tr>")
        For Each dr As DataRow In ComDr
            ht_str.AppendLine(ViewListTable_Row(dr))
        Next
        ht_str.AppendLine("<tr>")
        ht_str.AppendLine("<td colspan=""3"" style=""background:#FFF;color:#3366CC;font-weight:bold;"">" & _
            " + 组模板</td>")
        ht_str.AppendLine("</tr>")
        For Each dr As DataRow In GroupDr
            ht_str.AppendLine(ViewListTable_Row(dr))
        Next
        ht_str.AppendLine("<tr>")
        ht_str.AppendLine("<td colspan=""3"" style=""background:#FFF;color:#3366CC;font-weight:bold;"">" & _
            " + 个人模板</td>")
        ht_str.AppendLine("</tr>")
        For Each dr As DataRow In PeopleDr
            ht_str.AppendLine(ViewListTable_Row(dr))
        Next
        ht_str.AppendLine("</tbody>")
        ht_str.AppendLine("</table>")
        ht_str.AppendLine("</Div>")
        Return ht_str.ToString()
    End Function
    ''' <summary>
    ''' Produces the same cells as EditListTable_Row minus the action column, and performs no
    ''' permission check.
    ''' </summary>
    Private Function ViewListTable_Row(ByVal Dr As DataRow) As String
        Dim ht_str As New System.Text.StringBuilder
        ht_str.AppendLine("<tr>")
        ht_str.AppendLine("<td><img src=""Images/WebImg.gif"" align=""absmiddle"" />")
        ht_str.AppendLine("<a href=""javascript:ClickSubject(" & Dr("PMID") & ")"" onclick=""SubjectOnClick(this);"">" & System.Web.HttpUtility.HtmlEncode(Dr("Subject").ToString) & "</a></td>")
        ht_str.AppendLine("<td>" & System.Web.HttpUtility.HtmlEncode(Dr("UIDName").ToString()) & "</td>")
        ht_str.AppendLine("<td>" & System.Web.HttpUtility.HtmlEncode(Dr("PMmName").ToString()) & "</td>")
        ht_str.AppendLine("</tr>")
        Return ht_str.ToString()
    End Function

    ''' <summary>
    ''' Opens a connection from UserConn and queries templates with the current user's UID and
    ''' password, PMID 0 and the given Para. It closes the connection before returning the table.
    ''' </summary>
    Private Function GetMailTplDt(ByVal Para As Int16) As DataTable
        Dim UserCon As New GARRAVEX.UserConn.UserConn
        Dim conn As SqlConnection = UserCon.GetSqlDBconn()
        Dim cls As New Cls_GetProcessModel
        cls.OperationUid = UserCon.UserUID
        cls.Password = UserCon.UserPsw
        cls.PMID = 0
        cls.Para = Para
        Dim Dt As DataTable = cls.GetProcessModel(conn)
        conn.Close()
        Return Dt
    End Function


    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function DelMailTpl(ByVal Pmid As Integer, ByVal Mode As Integer) As String
        Dim UserCon As New GARRAVEX.UserConn.UserConn
        Dim conn As SqlConnection = UserCon.GetSqlDBconn()
        Dim cls As New Cls_DelProcessModel
        ' The credentials here come from ClsPub, whereas GetMailTplDt takes them from UserConn.
        cls.OperationUid = ClsPub.OperationUid
        cls.Password = ClsPub.Password
        cls.PMID = Pmid
        cls.DelProcessModel(conn)
        conn.Close()
        ' An invalid Mode still performs the deletion, and then returns GetTableList's message
        ' string instead of a table.
        Return GetTableList(Mode)
    End Function

End Class
