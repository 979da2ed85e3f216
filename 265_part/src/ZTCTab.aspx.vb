' Lists the ZTC records from GARRAVEX_Table in a paged DataGrid, with a text search,
' first/previous/next/last paging, row deletion and an add/edit popup opened through the client
' function fGhzw. The grid binds only on the first request and after each action.
' ViewState("ZTCFilter") holds the last search expression. DG1 clears it and binds the whole
' table. Find_ServerClick sets it. BindCurrent reapplies it, so paging after a search stays inside
' the search results. After each bind, the count and nowno labels show the page count and the
' 1-based current page.
Imports GARRAVEXLibrary
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Public Class ZTCTab
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents FindText As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Find As System.Web.UI.HtmlControls.HtmlInputButton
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
        '在此处放置初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            DG1()
        End If

        ' This runs on every request, postbacks included, so Button2 always opens the add popup on
        ' the client.
        button2.Attributes.Add("onclick", "fGhzw('AddZTC.aspx',450,290);")
    End Sub

    Sub DG1()
        Dim dbclass As New GARRAVEX_Table
        Dim ft As DataTable = dbclass.T_ZTC_Get("")
        ' Clearing the filter here means that Button1, delete and edit all return the grid to the
        ' unfiltered list.
        ViewState("ZTCFilter") = Nothing
        DataGrid1.DataSource = ft
        DataGrid1.DataBind()
        count.Text = DataGrid1.PageCount.ToString
        nowno.Text = (DataGrid1.CurrentPageIndex + 1).ToString
    End Sub

    Private Sub BindCurrent()
        If ViewState("ZTCFilter") Is Nothing Then
            DG1()
            Return
        End If
        Dim dbclass As New GARRAVEX_Table
        Dim ft As DataTable = dbclass.T_ZTC_Get("")
        ' Clone copies only the schema, so tt receives just the rows that match the stored filter.
        Dim tt As DataTable = ft.Clone
        For Each dr As DataRow In ft.Select(CStr(ViewState("ZTCFilter")))
            tt.Rows.Add(dr.ItemArray)
        Next
        DataGrid1.DataSource = tt
        DataGrid1.DataBind()
        pageno()
    End Sub
    ''' <summary>
    ''' Builds the edit link, which passes ZTCID in the query string to addZTC.aspx, opened in a 450
    ''' by 290 popup.
    ''' </summary>
    Function mch(ByVal ZTCID As String) As String
        mch = "<a href='#' onclick=""fGhzw('addZTC.aspx?&ZTCID=" & ZTCID & "',450,290);"">修改</a>"
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DG1()
    End Sub

    Private Sub homep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles homep.Click
        DataGrid1.CurrentPageIndex = 0
        BindCurrent()
    End Sub
    Sub pageno()
        count.Text = DataGrid1.PageCount.ToString
        nowno.Text = (DataGrid1.CurrentPageIndex + 1).ToString
    End Sub
    Private Sub upp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upp.Click
        If DataGrid1.CurrentPageIndex > 0 Then
            DataGrid1.CurrentPageIndex -= 1
            BindCurrent()
        End If
    End Sub

    Private Sub nextp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nextp.Click
        ' Moves forward only while a later page exists, for example index 2 with PageCount 3 gives
        ' 3 < 3, so the page stays put.
        If DataGrid1.CurrentPageIndex + 1 < DataGrid1.PageCount Then
            DataGrid1.CurrentPageIndex += 1
            BindCurrent()
        End If
    End Sub


    Private Sub lastp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lastp.Click
        DataGrid1.CurrentPageIndex = DataGrid1.PageCount - 1
        BindCurrent()
    End Sub


    Private Sub DataGrid1_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.DeleteCommand
        Dim dbclass As New GARRAVEX_Table
        ' The first cell's text is used as the key of the record to delete.
        dbclass.T_ZTC_Del(DataGrid1.Items(e.Item.ItemIndex).Cells(0).Text)
        ' When the only row on the last page is deleted and that page is not the first, step back
        ' one page so the index stays within range, for example index 2 of 3 pages becomes 1.
        If (DataGrid1.PageCount - DataGrid1.CurrentPageIndex) = 1 And DataGrid1.Items.Count = 1 And Not DataGrid1.CurrentPageIndex = 0 Then DataGrid1.CurrentPageIndex -= 1
        DG1()
    End Sub

    Private Sub DataGrid1_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.EditCommand
        ' The row index is kept in EditItemIndex, and the grid is rebound from the full,
        ' unfiltered table.
        DataGrid1.EditItemIndex = e.Item.ItemIndex
        DG1()
    End Sub

    Private Sub DataGrid1_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemCreated
        ' Every created item, header and footer included, gets this on its last cell, and a
        ' cancelled confirm stops the postback.
        e.Item.Cells(e.Item.Cells.Count - 1).Attributes.Add("onclick", "return confirm('你真的要删除吗?');")
    End Sub


    Private Sub Find_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Find.ServerClick
        Dim dbclass As New GARRAVEX_Table
        Dim ft As DataTable = dbclass.T_ZTC_Get("")
        Dim tt As New DataTable
        tt = ft.Clone
        Dim key As String = ""
        ' Wildcard and bracket characters are wrapped in brackets so the LIKE treats them
        ' literally, and quotes are doubled, so "a*b'" becomes "a[*]b''". A null value is treated
        ' as empty.
        For Each ch As Char In If(FindText.Value, "")
            If "*%[]".IndexOf(ch) >= 0 Then
                key &= "[" & ch & "]"
            ElseIf ch = "'"c Then
                key &= "''"
            Else
                key &= ch
            End If
        Next
        ' Matches the key as a substring of any one of five columns.
        Dim filter As String = "ZTCID like '*" + key + "*' or ZTC like '*" + key + "*' or Description like '*" + _
        key + "*' or Gfc like '*" + key + "*' or FLH like '*" + key + "*'"

        Dim drs() As DataRow = ft.Select(filter)
        ' The filter is stored so that the paging handlers can rebuild the same result set through
        ' BindCurrent.
        ViewState("ZTCFilter") = filter
        For Ri As Integer = 0 To drs.Length - 1
            tt.Rows.Add(drs(Ri).ItemArray)
        Next
        ' The page index is reset because the new result set may have fewer pages than the
        ' previous one.
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataSource = tt
        DataGrid1.DataBind()
        count.Text = DataGrid1.PageCount.ToString
        nowno.Text = (DataGrid1.CurrentPageIndex + 1).ToString


    End Sub
End Class
