Imports GARRAVEXLibrary

''' <summary>
''' Shows the rights list for one user in a paged grid. Page_Load sets the public path from the CID
''' query value. Every search or paging button first sets DataGrid1.CurrentPageIndex and then calls
''' getdata. getdata queries with the ID in HiddenField1, binds the rows and calls pageno to refresh
''' the page labels. Paging limits are checked against PageCount from the previous binding.
''' </summary>
Public Class Right_UsrRightLIst
    Inherits System.Web.UI.Page
    Public path As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim [lib] As New GARRAVEX_Public
        path = [lib].P_GetPath(CLng(Request.QueryString("CID")))
        '在此处放置初始化页的用户代码
    End Sub
    Sub getdata()
        ' When Text1 is empty, no query runs and Label1 emits an alert script, so the grid keeps
        ' its earlier rows.
        If Text1.Value <> "" Then
            Dim clsOBJ As New ZaltaTro.ClTo_G.Cls_GetUserAllRight
            Dim [LIB] As New GARRAVEX_UserConn
            Dim Conn As SqlClient.SqlConnection = [LIB].U_GetSqlDBconn
            Dim dt As DataTable
            Try
                ' CInt throws on an empty or non-numeric hidden value, but the Finally still
                ' closes the connection.
                clsOBJ.UID = CInt(HiddenField1.Value)
                dt = clsOBJ.GetUserAllRight(Conn)
            Finally
                Conn.Close()
            End Try
            ' A Nothing result becomes an empty table, so the bind shows no rows.
            If dt Is Nothing Then
                dt = New DataTable
            End If
            DataGrid1.DataSource = dt
            DataGrid1.DataBind()
            ' This runs after DataBind, so PageCount matches the new rows.
            pageno()
        Else
            Label1.Text = "<script>alert('请选择账号');</script>"
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Going back to page 0 keeps the index from pointing past the end of a shorter result.
        DataGrid1.CurrentPageIndex = 0
        getdata()
    End Sub
    Private Sub homep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles homep.Click
        DataGrid1.CurrentPageIndex = 0
        getdata()
    End Sub
    Sub pageno()
        count.Text = DataGrid1.PageCount.ToString
        nowno.Text = (DataGrid1.CurrentPageIndex + 1).ToString        '当前页码（即CurrentPageIndex）加上1，赋值给nowno
    End Sub

    Private Sub upp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upp.Click
        If Not (DataGrid1.CurrentPageIndex <= 0) Then     '当前页为第一页时不能转到上一页（若不判断，将出现异常）
            DataGrid1.CurrentPageIndex -= 1
            getdata()
        End If
    End Sub

    Private Sub nextp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nextp.Click
        If ((DataGrid1.CurrentPageIndex + 1) < DataGrid1.PageCount) Then    '当前页码小于总页码数时，才可能转到下一页
            DataGrid1.CurrentPageIndex += 1                                       '转到下一页
            getdata()
        End If
    End Sub

    Private Sub lastp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lastp.Click
        ' With a PageCount of 3 the index becomes 2, and with 0 it stays 0.
        DataGrid1.CurrentPageIndex = Math.Max(DataGrid1.PageCount - 1, 0)
        getdata()
    End Sub

    Private Sub Go_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Go.Click
        Dim go_to_page As Integer = 0
        Try
            ' A failed conversion is ignored and leaves the value at 0, which the check below
            ' rejects.
            go_to_page = CInt(TBno.Text)                               '将文本框中的字符串赋值到要跳转的页码，并且对文本框中的内容进行数据类型检查
        Catch
        End Try
        ' Entered numbers start at 1, so 3 with a PageCount of 5 becomes index 2.
        If ((go_to_page <= DataGrid1.PageCount) And (go_to_page > 0)) Then      '跳转页大于0并且不大于总页码数时才可能进行跳转
            DataGrid1.CurrentPageIndex = go_to_page - 1                                            '进行跳转
            getdata()
            Label1.Text = ""                                          '将错误信息置空
        Else
            Label1.Text = "<script>alert('超出范围');</script>"                      '文本框中的内容不符合要求，输出错误提示
        End If
    End Sub
End Class
