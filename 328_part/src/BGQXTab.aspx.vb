' Shows the records returned by GARRAVEX_Table.T_BGXQ_Get in a paged DataGrid, with first,
' previous, next and last link buttons, row delete and edit commands, and popup links for adding
' or changing a record. Page_Load rebinds through DG1 on every request, postbacks included, before
' any click handler runs. Each handler then changes DataGrid1's page or edit index and calls DG1
' again, so the grid and the page labels always reflect the latest data.
Imports GARRAVEXLibrary

Public Class BGQXTab
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents count As System.Web.UI.WebControls.Label
    Protected WithEvents nowno As System.Web.UI.WebControls.Label
    Protected WithEvents homep As System.Web.UI.WebControls.LinkButton
    Protected WithEvents upp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents nextp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lastp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求此方法调用
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call DG1()
        ' Clicking Button2 calls the client function fGhzw with the add page and the sizes 450 and
        ' 290.
        Button2.Attributes.Add("onclick", "fGhzw('AddBGQX.aspx',450,290);")
    End Sub

    ''' <summary>
    ''' Reloads the whole table on every call, then sets count to PageCount and nowno to the 1-based
    ''' page. For example, index 2 shows "3".
    ''' </summary>
    Sub DG1()
        Dim DT As DataTable
        Dim garravex As New GARRAVEX_Table '数据库操作类
        DT = garravex.T_BGXQ_Get

        DataGrid1.DataSource = DT
        DataGrid1.DataBind()
        count.Text = DataGrid1.PageCount.ToString
        nowno.Text = (DataGrid1.CurrentPageIndex + 1).ToString
    End Sub

    ''' <summary>
    ''' Builds the edit link HTML. BGQX is URL-encoded and each apostrophe becomes %27, so the value
    ''' cannot end the single-quoted script string. For example, ID 5 and a'b give
    ''' "?ID=5&amp;BGQX=a%27b".
    ''' </summary>
    Function mch(ByVal ID As Integer, ByVal BGQX As String) As String
        Dim a(4) As String
        a(0) = "<a href='#' onclick=""fGhzw('addBGQX.aspx?ID="
        a(1) = CStr(ID)
        a(2) = "&BGQX="
        a(3) = System.Web.HttpUtility.UrlEncode(BGQX, Request.ContentEncoding).Replace("'", "%27")
        a(4) = "',450,290);"">修改</a>"
        Return Join(a, "")
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call DG1()
    End Sub

    Private Sub homep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles homep.Click '首页
        DataGrid1.CurrentPageIndex = 0
        Call DG1()
    End Sub

    ''' <summary>
    ''' Refreshes only the two labels from the grid's current state, without reloading the data.
    ''' </summary>
    Sub pageno() '页码
        count.Text = DataGrid1.PageCount.ToString
        nowno.Text = (DataGrid1.CurrentPageIndex + 1).ToString
    End Sub

    Private Sub upp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upp.Click '上一页
        If DataGrid1.CurrentPageIndex > 0 Then
            DataGrid1.CurrentPageIndex -= 1
            Call DG1()
        End If
    End Sub

    Private Sub nextp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nextp.Click '下一页
        ' With 3 pages, index 2 fails this test, so the page stays put.
        If (DataGrid1.CurrentPageIndex + 1) < DataGrid1.PageCount Then
            DataGrid1.CurrentPageIndex += 1
            Call DG1()
        End If
    End Sub

    Private Sub lastp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lastp.Click '尾页
        DataGrid1.CurrentPageIndex = DataGrid1.PageCount - 1
        Call DG1()
    End Sub

    Private Sub DataGrid1_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.DeleteCommand
        Dim garravex As New GARRAVEX_Table '数据库操作类
        ' The record ID is read from the text of the row's first cell. CInt throws if that text is
        ' not numeric.
        garravex.T_BGQX_Del(CInt(DataGrid1.Items(e.Item.ItemIndex).Cells(0).Text))
        ' When the only row on a last page beyond the first is deleted, step back one page. For
        ' example, with PageCount 3, index 2 and one item, the index becomes 1.
        If DataGrid1.PageCount - DataGrid1.CurrentPageIndex = 1 And DataGrid1.Items.Count = 1 And DataGrid1.CurrentPageIndex <> 0 Then
            DataGrid1.CurrentPageIndex -= 1
        End If
        Call DG1()
    End Sub

    Private Sub DataGrid1_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.EditCommand
        ' After the rebind, that row renders in edit mode.
        DataGrid1.EditItemIndex = e.Item.ItemIndex
        Call DG1()
    End Sub

    Private Sub DataGrid1_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemCreated '删除提示
        ' The confirmation is added to the last cell of every created item. Returning false from
        ' confirm cancels the postback.
        e.Item.Cells(e.Item.Cells.Count - 1).Attributes.Add("onclick", "return confirm('你真的要删除吗?');")
    End Sub

End Class
