' An ASP.NET page that lists the rights of the category whose id comes in the CID query string, in
' a paged DataGrid with first, previous, next and last buttons. Page_Load binds the grid through
' DG1 on every request, then reads the category's path, subject, file number and file date into
' public fields. Each paging handler changes the grid's page index and binds again through DG1,
' then clears Label1 or fills it with an alert script.
Imports ZaltaTro
Imports System.Data.SqlClient
Imports GARRAVEXLibrary
Imports ZaltaTro.ClTo_G

Public Class File_CategoryRightList
    Inherits System.Web.UI.Page

    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents count As System.Web.UI.WebControls.Label
    Protected WithEvents nowno As System.Web.UI.WebControls.Label
    Protected WithEvents homep As System.Web.UI.WebControls.LinkButton
    Protected WithEvents upp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents nextp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lastp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Public fields for the page markup; fileno and filedate keep their defaults when the catalog
    ''' row holds nulls.
    ''' </summary>
    Public path, subj, fileno As String, filedate As Date
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs before any click handler, so a paging postback binds once here and again in
        ' the handler with the new index.
        DG1()

        Dim dwladmin As New GARRAVEX_Public
        path = dwladmin.P_GetPath(CLng(Request.QueryString("CID")))
        Dim dt As DataTable
        dt = dwladmin.P_GetCatalog(CLng(Request.QueryString("CID")))
        If Not dt Is Nothing Then
            ' Needs at least one row whenever the table is not Nothing.
            subj = CStr(dt.Rows(0).Item("subject"))
            If Not IsDBNull(dt.Rows(0).Item("fileno")) Then
                fileno = CStr(dt.Rows(0).Item("fileno"))
            End If
            If Not IsDBNull(dt.Rows(0).Item("filedate")) Then
                filedate = CDate(dt.Rows(0).Item("filedate"))
            End If
            If Not IsDBNull(filedate) Then
                ' Cuts filedate to its date part by passing it through the short date string.
                filedate = CDate(filedate.ToShortDateString)
            End If
        End If
    End Sub

    Sub DG1()
        Dim DwlConn As New GARRAVEX_UserConn
        Dim conn As SqlConnection = DwlConn.U_GetSqlDBconn
        Dim dwladmin As New Cls_GetCategoryRight
        dwladmin.OperationUid = DwlConn.UserUID
        dwladmin.Password = DwlConn.UserPsw
        ' A missing or non-numeric CID makes CInt throw.
        dwladmin.ID = CInt(Request.QueryString("CID"))
        DataGrid1.DataSource = dwladmin.GetCategoryRight(conn)
        conn.Close()
        DataGrid1.DataBind()
    End Sub
    Private Sub homep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles homep.Click
        DataGrid1.CurrentPageIndex = 0
        DG1()
        Label1.Text = ""
    End Sub

    Sub pageno()
        ' Shows the total pages and the 1-based page; index 0 of 3 pages shows 1 and 3.
        count.Text = DataGrid1.PageCount.ToString
        nowno.Text = (DataGrid1.CurrentPageIndex + 1).ToString
    End Sub

    Private Sub upp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles upp.Click
        If DataGrid1.CurrentPageIndex > 0 Then
            DataGrid1.CurrentPageIndex -= 1
            DG1()
            Label1.Text = ""
        Else
            Label1.Text = "<script>alert('已经是首页');</script>"
        End If
    End Sub

    Private Sub nextp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nextp.Click
        ' With 3 pages at index 2, 2 + 1 is not less than 3, so the alert is shown.
        If DataGrid1.CurrentPageIndex + 1 < DataGrid1.PageCount Then
            DataGrid1.CurrentPageIndex += 1
            DG1()
            Label1.Text = ""
        Else
            Label1.Text = "<script>alert('已经是末页');</script>"
        End If
    End Sub

    Private Sub lastp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lastp.Click
        ' With 5 pages this sets index 4.
        DataGrid1.CurrentPageIndex = DataGrid1.PageCount - 1
        DG1()
        Label1.Text = ""
    End Sub
End Class
