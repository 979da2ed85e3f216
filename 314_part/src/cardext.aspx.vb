' Shows the details of one catalog entry, named by the CID query value, as a read-only form. On
' the first request Page_Load parses CID, stores it in the hidden CId field and calls BIng. BIng
' loads the entry row, fetches field captions for the parent's kind, fills the inputs and binds
' the extra rows into DataGrid1. It then calls SetRight, which writes a script call that opens or
' closes editing. The GetDate link reruns BIng on postback using the id kept in CId.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ZaltaTro.ClTo_G

Public Class BankCard_CardExt
    Inherits System.Web.UI.Page

    Protected WithEvents Path As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents SubjectName As System.Web.UI.WebControls.Label
    Protected WithEvents Subject As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents AuthorName As System.Web.UI.WebControls.Label
    Protected WithEvents Author As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents TagName As System.Web.UI.WebControls.Label
    Protected WithEvents Tag As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents FLHName As System.Web.UI.WebControls.Label
    Protected WithEvents FLH As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents FileDateName As System.Web.UI.WebControls.Label
    Protected WithEvents FileDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents QuantityName As System.Web.UI.WebControls.Label
    Protected WithEvents Quantity As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents GeogIdName As System.Web.UI.WebControls.Label
    Protected WithEvents GeogId As System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' Gets raw anchor HTML that links to the map page when the entry has a GeogId.
    ''' </summary>
    Protected WithEvents GeogMap As System.Web.UI.WebControls.Label
    Protected WithEvents ArchiveNoName As System.Web.UI.WebControls.Label
    Protected WithEvents ArchiveNo As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents GDBHName As System.Web.UI.WebControls.Label
    Protected WithEvents GDBH As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents DescriptionName As System.Web.UI.WebControls.Label
    Protected WithEvents Description As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents GetDate As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Keeps the entry id across postbacks; SetRight and GetDate_Click read it before the query
    ''' string.
    ''' </summary>
    Protected WithEvents CId As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Collects script blocks written by SetRight.
    ''' </summary>
    Protected WithEvents Java As System.Web.UI.WebControls.Label
    Protected WithEvents Mess As System.Web.UI.WebControls.Label
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack Then Exit Sub


        ' A missing CID yields Nothing, which VB compares equal to "", so the page stays empty
        ' without an error.
        If Request.QueryString("CID") <> "" Then
            Try
                ' A non-numeric CID throws here and lands in the catch below, as does any
                ' exception raised inside BIng.
                Dim KId As Long = Convert.ToInt64(Request.QueryString("CID").ToString.Trim)
                CId.Value = KId.ToString
                BIng(KId)
            Catch ex As Exception
                Mess.Text = "无法获取该条目的详细信息,请确认你有足够的权限阅读该文件!"
            End Try
        End If
    End Sub
    Public Sub SetRight()
        Dim CatalogId As Int64 = 0
        ' The hidden field wins over the query string; with neither set, CatalogId stays 0 and no
        ' script is written.
        If Me.CId.Value <> String.Empty Then
            CatalogId = Convert.ToInt64(CId.Value)
        ElseIf Request.QueryString("CID") <> String.Empty Then
            CatalogId = Convert.ToInt64(Request.QueryString("CID").ToString.Trim)
        End If
        If CatalogId = 0 Then Exit Sub
        Dim cls As New ZaltaTro.ClTo_G.Cls_GetRight
        Dim conn As SqlClient.SqlConnection
        Dim DBuserconn As New GARRAVEXLibrary.GARRAVEX_UserConn
        conn = DBuserconn.U_GetSqlDBconn
        cls.ID = CatalogId
        cls.OperationUid = DBuserconn.UserUID
        cls.Password = DBuserconn.UserPsw
        Try
            cls.GetRight(conn)
        Finally
            ' The connection is closed even when GetRight throws.
            conn.Close()
        End Try
        If cls.CanWrite = True Then
            ' The script is appended with &= to whatever text Java already holds.
            Java.Text &= "<script>" & "openEdit();" & "</script>"
        Else
            Java.Text &= "<script>" & "ColesEdit();" & "</script>"
        End If

    End Sub
    Public Sub BIng(ByVal Id As Int64)
        ' Every input is disabled, so the page only displays values, and browsers do not post
        ' disabled fields back.
        Path.Disabled = True
        Tag.Disabled = True
        FLH.Disabled = True
        Author.Disabled = True
        FileDate.Disabled = True
        Subject.Disabled = True
        GeogId.Disabled = True
        Description.Disabled = True
        GDBH.Disabled = True
        ArchiveNo.Disabled = True
        Quantity.Disabled = True
        Dim sqlconn As SqlClient.SqlConnection
        Dim GARRAVEX_File As New GARRAVEXLibrary.GARRAVEX_File
        Dim dt As DataTable = GARRAVEX_File.P_GetCatalog(Id)
        ' If the lookup finds nothing, the method returns before the captions, the grid or
        ' SetRight are reached.
        If dt Is Nothing Then Exit Sub
        If dt.Rows.Count = 0 Then Exit Sub
        Dim Pid As Int64 = dt.Rows(0).Item("Pid")
        Dim CatBase As New GARRAVEX.Catalog.CatalogBase
        Dim dtkind As DataTable = CatBase.GetCatalog(Pid)
        Dim dtkId As Short = dtkind.Rows(0).Item("Kind")
        Dim usc As New GARRAVEX.UserConn.UserConn
        sqlconn = usc.GetSqlDBconn
        Try
        ' Example: Pid 0 with Kind 0 gives ParaVal 2; Pid 5 with any Kind gives 1. VB's And
        ' evaluates both sides here.
        Dim ParaVal As Short = IIf(Pid = 0 And dtkId = 0, 2, 1)
        Dim pn As New ZaltaTro.ClToMod.Cls_ProName
        pn.reshName(dtkId, Pid, sqlconn, ParaVal)
        ' Every caption lookup passes 2. The Quantity caption is looked up under "Pages", the same
        ' column that fills Quantity below.
        Me.TagName.Text = pn.GetTName("Tag", 2)
        Me.FLHName.Text = pn.GetTName("FLH", 2)
        Me.AuthorName.Text = pn.GetTName("Author", 2)
        Me.FileDateName.Text = pn.GetTName("FileDate", 2)
        Me.SubjectName.Text = pn.GetTName("Subject", 2)
        Me.GeogIdName.Text = pn.GetTName("GeogId", 2)
        Me.DescriptionName.Text = pn.GetTName("Description", 2)
        Me.GDBHName.Text = pn.GetTName("GDBH", 2)
        Me.ArchiveNoName.Text = pn.GetTName("ArchiveNo", 2)
        Me.QuantityName.Text = pn.GetTName("Pages", 2)
        Finally
            sqlconn.Close()
        End Try

        ' Columns that are DBNull leave their input at its default value.
        If IsDBNull(dt.Rows(0).Item("Description")) = False Then
            Description.Value = dt.Rows(0).Item("Description")
        End If
        If IsDBNull(dt.Rows(0).Item("GDBH")) = False Then
            GDBH.Value = dt.Rows(0).Item("GDBH")
        End If
        If IsDBNull(dt.Rows(0).Item("ArchiveNo")) = False Then
            ArchiveNo.Value = dt.Rows(0).Item("ArchiveNo")
        End If
        If IsDBNull(dt.Rows(0).Item("Pages")) = False Then
            Quantity.Value = dt.Rows(0).Item("Pages")
        End If
        Path.Value = GARRAVEX_File.P_GetPath(Id)
        If IsDBNull(dt.Rows(0).Item("Tag")) = False Then
            Tag.Value = dt.Rows(0).Item("Tag")
        End If
        If IsDBNull(dt.Rows(0).Item("FLH")) = False Then
            FLH.Value = dt.Rows(0).Item("FLH")
        End If
        If IsDBNull(dt.Rows(0).Item("Author")) = False Then
            Author.Value = dt.Rows(0).Item("Author")
        End If

        ' The date is shown in the long date pattern of the server's current culture.
        FileDate.Value = CDate(dt.Rows(0).Item("FileDate")).ToLongDateString
        Subject.Value = dt.Rows(0).Item("Subject")

        If IsDBNull(dt.Rows(0).Item("GeogId")) = False Then
            GeogId.Value = dt.Rows(0).Item("GeogId")
            ' The id is URL-encoded for the query string, then HTML-encoded for the attribute. For
            ' example, "a b" becomes "a+b".
            GeogMap.Text = "<a href=""../GeogMap/ShowMap.aspx?GeogId=" & Server.HtmlEncode(Server.UrlEncode(CStr(dt.Rows(0).Item("GeogId")))) & """ target='_blank'>地图</a>"
        End If

        dt = Nothing
        ' This has its own Try, so a failed grid load shows the message but SetRight still runs.
        Try
            dt = GARRAVEX_File.F_GetFile_htm(Id, "Ext")
            DataGrid1.DataSource = dt
            DataGrid1.DataBind()
        Catch ex As Exception
            Mess.Text = "无法获取该条目的详细信息,请确认你有足够的权限阅读该文件!"
        End Try
        '权限控制
        SetRight()
    End Sub

    Private Sub GetDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetDate.Click
        ' If CId is empty or not numeric, KId stays 0 and BIng is still called with it.
        Dim KId As Int64 = 0
        Try
            KId = Convert.ToInt64(CId.Value)
        Catch

        End Try

        BIng(KId)
    End Sub

    Private Sub DataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        ' Only data rows get the hover script; header, footer and pager rows are skipped.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' Saves the row's background in the page-level currentcolor variable so that
            ' onmouseout can restore it.
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#f4f4f4'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub
End Class
