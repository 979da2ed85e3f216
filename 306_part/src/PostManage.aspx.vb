Imports System.Data
Imports GARRAVEXLibrary
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class PostManage
    Inherits System.Web.UI.Page

    ''声明一个SQL数据库连接
    Public tempDBcon As SqlClient.SqlConnection
    ' 部门数据绑定变量
    Public PostName, PostDesc, SVn, DBn, UrlSV, UrlDB, Psw As String
    Public PostRid, PostId, Uid As Integer
    Public clPub As New ClsPub
    Public Shared pEnum As System.Collections.IEnumerator
#Region " Web 窗体设计器生成的代码 "

    Private garravex As GARRAVEX_UserConn

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '可以修改它的位置，但不要用代码编辑器修改它。
    Protected WithEvents Post_Name As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Post_Desc As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Datagrid2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Post_ID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Post_RID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents postManage_frm As System.Web.UI.HtmlControls.HtmlForm
#End Region

    ''' <summary>
    ''' Runs on every request. The Ajax registration lets client script call the AjaxMethod
    ''' functions below as PostManage.X(...). Button1's onclick first stores getTotalRole() into
    ''' Post_RID. It then calls IsPostExist synchronously and cancels the submit when the name
    ''' already exists and Post_ID is 0, meaning a new post. The grid is bound only on the first
    ''' load; postbacks rebind in their own handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        Ajax.Utility.RegisterTypeForAjax(GetType(PostManage))
        Button1.Attributes.Add("onclick", "javascript:document.forms[0].Post_RID.value  = getTotalRole();" & _
                "if(PostManage.IsPostExist(Post_Name.value).value&&Post_ID.value==0) {alert('岗位已存在!');return false;}")
        Button2.Attributes.Add("onclick", "javascript:if(confirm('确认删除此岗位?')==   false)   return   false;")
        If (Not Page.IsPostBack) Then
            getPara()
            DataGridBind()
        End If
    End Sub

    ''' <summary>
    ''' Fills the per-request fields from the form, the GARRAVEX_UserConn user and the session.
    ''' AddPost, DelPost and DataGridBind all read tempDBcon, Uid and Psw, so this must run before
    ''' any of them in a handler.
    ''' </summary>
    Private Sub getPara()
        '变量的赋值
        garravex = New GARRAVEX_UserConn
        ' 部门数据绑定变量
        PostName = Me.Post_Name.Value
        PostDesc = Me.Post_Desc.Value
        PostRid = Me.Post_RID.Value
        PostId = Me.Post_ID.Value
        Uid = garravex.UserUID
        Psw = garravex.UserPsw
        SVn = ClsPub.SV
        DBn = ClsPub.DB
        UrlSV = Session.Item("SVn")
        UrlDB = Session.Item("DBn")
        tempDBcon = garravex.U_GetSqlDBconn
    End Sub

    ''' <summary>
    ''' Adds only new posts. A blank name or a nonzero Post_ID (a row picked for editing) exits. For
    ''' example, Post_ID=7 returns without calling AddRole. A duplicate name is rechecked here
    ''' because the client check can be bypassed.
    ''' </summary>
    Private Sub AddPost()
        If PostName = "" Or PostId > 0 Then
            Exit Sub
        End If
        If IsPostExist(PostName) And PostId = 0 Then
            Exit Sub
        End If
        clPub.AddRole(tempDBcon, Uid, Psw, PostName, PostRid, 0, PostDesc)
    End Sub


    ''' <summary>
    ''' Ajax entry point, so it builds its own connection and credentials instead of using getPara.
    ''' It returns the RightID column of the first row AddRole returns. With no rows it falls back
    ''' to PostR; for example, PostR=5 and an empty table give 5.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.Read)> _
    Public Function ModPost(ByVal Postn As String, ByVal PostR As Integer, ByVal PostI As Integer, ByVal PostD As String) As Integer

        garravex = New GARRAVEX_UserConn
        ' 部门数据绑定变量
        tempDBcon = garravex.U_GetSqlDBconn
        Uid = garravex.UserUID
        Psw = garravex.UserPsw
        Dim tPostId As Integer = PostR
        Dim dtrole As DataTable
        dtrole = clPub.AddRole(tempDBcon, Uid, Psw, Postn, PostR, PostI, PostD)
        If dtrole.Rows.Count > 0 Then
            tPostId = dtrole.Rows(0).Item("RightID")
        End If
        Return tPostId

    End Function

    Private Sub DelPost()
        clPub.DelRole(tempDBcon, Uid, Psw, PostId)
    End Sub


    ''' <summary>
    ''' Rows are shown newest-first by RightID descending. The view's enumerator is kept in the
    ''' shared pEnum.
    ''' </summary>
    Private Sub DataGridBind()
        ''绑定DataGrid
        Dim dtrole As DataTable = clPub.getRole(tempDBcon, 0)

        Dim viewRole As DataView = New DataView(dtrole, "", "RightID DESC", DataViewRowState.CurrentRows)
        pEnum = viewRole.GetEnumerator
        Datagrid2.DataSource = viewRole
        Datagrid2.DataBind()
    End Sub

    ''' <summary>
    ''' Returns the RightID of the first row getRole gives for postid, or 0 when there are none.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.Read)> _
    Public Function getRightID(postid As Integer) As Integer
        garravex = New GARRAVEX_UserConn
        Dim dtrole As DataTable
        dtrole = clPub.getRole(tempDBcon, postid)
        If dtrole.Rows.Count > 0 Then
            Return dtrole.Rows(0).Item("RightID")
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Only data rows get script; header, footer and pager rows are skipped. A click copies the
    ''' row's name, description, RightID and ID into the form fields. That switches Button1 into
    ''' edit mode, because Post_ID becomes nonzero. Name and description pass through JsStringEncode
    ''' because they are placed inside single-quoted JavaScript strings.
    ''' </summary>
    Private Sub Datagrid2_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles Datagrid2.ItemDataBound
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then
            Dim idD As String = CType(e.Item.DataItem, System.Data.DataRowView).Item("ID").ToString
            Dim RightID As String = getRightID(idD).ToString()
            Dim NameD As String = CType(e.Item.DataItem, System.Data.DataRowView).Item("Name").ToString
            Dim DesD As String = CType(e.Item.DataItem, System.Data.DataRowView).Item("Description").ToString
            e.Item.Attributes.Add("onmouseover", "orgforeColor=this.style.color;orgColor=this.style.backgroundColor;" _
                                + "if(this.style.backgroundColor!='highlight') this.style.backgroundColor='#cccccc';" _
                                + "this.style.cursor='hand';")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=orgColor;this.style.color=orgforeColor;this.style.cursor='default';")
            e.Item.Attributes.Add("RightID", RightID)
            e.Item.Attributes.Add("onclick", "ModifyRight(this);document.all('Post_Name').value='" + JsStringEncode(NameD) + "';document.all('Post_Desc').value='" + JsStringEncode(DesD) + "';document.all('Post_RID').value=" + RightID + ";" _
                + "ClickRow(this);" + "orgforeColor='#ffffff';orgColor='highlight';ClickedRow=this;document.all('Post_ID').value=" + idD)
        End If
    End Sub

    Private Shared Function JsStringEncode(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            Dim code As Integer = Convert.ToInt32(c)
            If code < 32 OrElse code = &H2028 OrElse code = &H2029 OrElse c = "\"c OrElse c = "'"c OrElse c = """"c _
                OrElse c = "<"c OrElse c = ">"c OrElse c = "&"c Then
                sb.Append("\u").Append(code.ToString("x4"))
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.Read)> _
    Public Function IsPostExist(ByVal newPostn As String) As Boolean
        ' The connection is closed right after the DataView is built, since only the in-memory
        ' table is scanned afterwards.
        Dim cn As SqlConnection = New GARRAVEX_UserConn().U_GetSqlDBconn
        ' This local pEnum shadows the shared field of the same name.
        Dim pEnum As System.Collections.IEnumerator = New DataView(clPub.getRole(cn, 0)).GetEnumerator
        cn.Close()
        pEnum.Reset()
        Dim existName As String
        While pEnum.MoveNext
            existName = CType(pEnum.Current, System.Data.DataRowView).Item("name")

            ' String.Equals is an exact, case-sensitive match, so "Admin" and "admin" count as
            ' different posts.
            If existName.Equals(newPostn) Then
                Return True
            End If
        End While
        Return False
    End Function

    ''' <summary>
    ''' getPara runs first so DataGridBind has a connection. The text boxes are cleared so a row
    ''' picked on the old page isn't carried over.
    ''' </summary>
    Private Sub Datagrid2_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        getPara()
        Datagrid2.CurrentPageIndex = e.NewPageIndex
        Post_Name.Value = ""
        Post_Desc.Value = ""
        DataGridBind()
    End Sub

    Private Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        getPara()
        AddPost()
        DataGridBind()
        ' Resets the hidden ID so the next submit is treated as a new post.
        Me.Post_ID.Value = 0
    End Sub

    Private Sub Button2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.ServerClick
        getPara()
        DelPost()
        ' Items.Count still holds the rows shown before the delete. If that page had one row and
        ' wasn't the first, step back a page so the grid isn't bound to an empty page. For
        ' example, deleting the only row on page 3 shows page 2.
        If Datagrid2.Items.Count = 1 And Datagrid2.CurrentPageIndex > 0 Then
            Datagrid2.CurrentPageIndex = Datagrid2.CurrentPageIndex - 1
        End If
        DataGridBind()
        Me.Post_ID.Value = 0
    End Sub
End Class
