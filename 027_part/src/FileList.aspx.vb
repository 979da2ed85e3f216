Imports System.Text
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports GARRAVEXLibrary
Imports ZaltaTro
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_G

Partial Public Class File_Filelist
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs before view state is loaded, so the server and database switch and the dynamically
    ''' added grid columns are in place before post-back data and the SortCommand event are restored
    ''' against that same column set.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ReSet()
        BindDGColumns()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These headers make the response already expired and tell browsers and proxies not to
        ' cache it, so each visit or paging link fetches the list again.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now().AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        ' OneBind runs on every request, post-backs included, so the title, path and batch button
        ' are rebuilt each time.
        OneBind()
        ' The grid is bound here only on the first request or when the hidden AddFlag is nonzero;
        ' on a sort post-back the SortCommand handler does its own binding.
        If Page.IsPostBack = False Or AddFlag.Value <> 0 Then
            DataList_File_bind("")
        End If


        ' Response.Write during Load puts this script ahead of the rendered page markup, exposing
        ' the operating user id to client script as the global uid.
        Response.Write("<Script>var uid=" & ClsPub.OperationUid & "</Script>")


    End Sub

    ''' <summary>
    ''' Acts only when both SV and DB are present and at least one differs from the current
    ''' connection, for example SV=A&amp;DB=B while connected to A/C; it then resets the connection
    ''' and also records the pair in ClsPub.SV and ClsPub.DB.
    ''' </summary>
    Public Sub ReSet()
        Dim C As New GARRAVEX_UserConn
        If (Request.QueryString("SV") <> "" And Request.QueryString("DB") <> "") Then
            If Request.QueryString("SV") <> C.SerSVName Or Request.QueryString("DB") <> C.SerDBName Then
                C.U_ReSet(Request.QueryString("SV"), Request.QueryString("DB"))
                Dim CDM As New ClsPub
                ClsPub.SV = Request.QueryString("SV")
                ClsPub.DB = Request.QueryString("DB")
            End If
        End If
    End Sub

    Public Sub OneBind()
        Dim P As New GARRAVEX_Public

        ' A search without Gdbh gets the fixed search-results title; every other case, including
        ' an empty CID, falls through to Get_CatName.
        If Request.QueryString("Type") = "Search" And Request.QueryString("Gdbh") = "" Then
            Cat_Name.Text = "<img src='images/findLogo.gif' width='16' height='16' border='0'>&nbsp;查找结果"
        ElseIf Not Request.QueryString("CID") = "" Then
            Get_CatName()
        Else
            Get_CatName()

        End If

        ' Copied after Cat_Name is set, so this must stay below the title branch.
        fileTitle.Text = Cat_Name.Text

        ' The breadcrumb path is built only for a non-search request that names a CID.
        If Not Request.QueryString("Type") = "Search" And Request.QueryString("CID") <> "" Then
            Me.path.Text = P.P_GetPath(Request.QueryString("CID"))
        Else
            Me.path.Text = ""
        End If

        ' Math.random makes each dialog URL unique, so the batch update page is not served from
        ' cache.
        BatchUp.Attributes.Add("Onclick", "callDialog1('BatchUpdate.aspx?'+Math.random(),550,520);")

        If P.U_IsAdmin = False Then
            BatchUp.Visible = False
        End If

        Dim ul As New UserConfig

        ' UserConfig.CategoryPic picks exactly one of the two title displays: the category picture
        ' row or the text title.
        If ul.CategoryPic = False Then
            Me.CategoryPicTR.Style.Add("display", "none")
            fileTitle.Style.Add("display", "")
        Else
            Me.CategoryPicTR.Style.Add("display", "")
            fileTitle.Style.Add("display", "none")
        End If

    End Sub

    ''' <summary>
    ''' Fills Cat_Name from one of three sources. A real CID (not empty, not "0") reads its catalog
    ''' row, which must exist because Rows(0) is read directly. A "#RecycleBin" suffix shows the
    ''' user's name with the recycle-bin label; other rows show Subject. Otherwise the database
    ''' description is shown.
    ''' </summary>
    Public Sub Get_CatName()
        Dim FC As New GARRAVEX_File
        If Not Request.QueryString("CID") = "" And Not Request.QueryString("CID") = "0" Then
            Dim dt As DataTable
            dt = FC.P_GetCatalog(Request.QueryString("CID"))
            If dt.Rows(0).Item("Suffix").ToString = "#RecycleBin" Then
                Cat_Name.Text = FC.UserCName & "的回收站"
            Else
                Cat_Name.Text = dt.Rows(0).Item("Subject")
            End If
        Else
            Dim DbName As String
            Dim dt As DataTable
            Dim Cls = New ZaltaTro.ClTo_G.Cls_GetDbName
            Dim dbconn As SqlClient.SqlConnection = FC.U_GetSqlDBconn
            Cls.OperationUid = FC.UserUID
            Cls.Password = FC.UserPsw
            Cls.ServerName = FC.SerSVName
            Cls.DatabaseName = FC.SerDBName
            dt = Cls.GetDbName(dbconn)
            ' The connection is closed as soon as the description query returns, before the result
            ' is inspected.
            dbconn.Close()
            DbName = ""
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    If Not IsDBNull(dt.Rows(0).Item("Description")) Then
                        DbName = dt.Rows(0).Item("Description")
                    End If

                End If
            End If
            ' A missing table, no rows, a DBNull or an empty description all fall back to the
            ' server's database name.
            Cat_Name.Text = IIf(DbName = String.Empty, FC.SerDBName, DbName) '库设置
        End If

    End Sub
    ''' <summary>
    ''' Chooses the column layout XML from the catalog Kind: 1, 2, 3 and 4 map to FileList_R, _D, _Z
    ''' and _W. CId only decides whether a lookup happens; the lookup itself reads the CID query
    ''' string. CId 0, any other Kind, or any exception keeps FileList_Columns.xml.
    ''' </summary>
    Public Function GetXmlDs(ByVal CId As Long) As DataSet

        Dim xmlpath As String = "FileList_Columns.xml"
        Dim dt As DataTable = Nothing
        Dim FC As New GARRAVEX_File

        Try
            If CId <> 0 Then
                dt = FC.P_GetCatalog(Request.QueryString("CID"))
                If CInt(dt.Rows(0).Item("Kind")) = 1 Then
                    xmlpath = "FileList_R.xml"
                    DataList_File.Columns.Clear()
                ElseIf CInt(dt.Rows(0).Item("Kind")) = 2 Then
                    xmlpath = "FileList_D.xml"
                    DataList_File.Columns.Clear()
                ElseIf CInt(dt.Rows(0).Item("Kind")) = 3 Then
                    xmlpath = "FileList_Z.xml"
                    DataList_File.Columns.Clear()
                ElseIf CInt(dt.Rows(0).Item("Kind")) = 4 Then
                    xmlpath = "FileList_W.xml"
                    DataList_File.Columns.Clear()
                End If
            End If
        Catch ex As Exception
        End Try

        Dim ds As New DataSet
        ' The layout file is read from the XML folder beside the page. Its first table holds one
        ' row per column, with HeaderText, SortExpression, DataField, Width and visible.
        ds.ReadXml(Request.MapPath("XML/" & xmlpath))

        Dim dbconn = FC.U_GetSqlDBconn
        Dim cls As New Cls_ProName
        If Not dt Is Nothing Then
            ' Mode 1 passes the catalog's Kind and ID; without a catalog row, mode 2 is passed
            ' with zeros.
            cls.reshName(CInt(dt.Rows(0).Item("Kind")), Convert.ToInt64(dt.Rows(0).Item("ID")), dbconn, 1)
        Else
            cls.reshName(0, 0, dbconn, 2)
        End If

        ' A non-empty name from GetTName, keyed by the column's SortExpression, replaces the XML
        ' header; an empty result keeps the XML text.
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim str As String = cls.GetTName(ds.Tables(0).Rows(i).Item("SortExpression"), 2)
            If str <> "" Then
                ds.Tables(0).Rows(i).Item("HeaderText") = str
            End If
        Next
        dbconn.Close()
        Return ds
    End Function

    ''' <summary>
    ''' A non-numeric CID makes CLng throw, so for example CID=abc falls back to the default layout
    ''' through GetXmlDs(0).
    ''' </summary>
    Public Sub BindDGColumns()
        Dim ds As DataSet
        If Request.QueryString("CID") <> "" Then

            Try
                ds = GetXmlDs(CLng(Request.QueryString("CID")))
            Catch ex As Exception
                ds = GetXmlDs(0)
            End Try
        Else
            ds = GetXmlDs(0)
        End If
        BIngColumns(ds)
    End Sub

    ''' <summary>
    ''' Only rows whose visible field converts to True become BoundColumns. Width is parsed by Unit,
    ''' so "120px" gives a 120-pixel column. Clearing first keeps repeated calls from doubling the
    ''' columns.
    ''' </summary>
    Public Sub BIngColumns(ByVal VsXmlDs As DataSet)
        DataList_File.Columns.Clear()
        For j As Integer = 0 To VsXmlDs.Tables(0).Rows.Count - 1
            If CBool(VsXmlDs.Tables(0).Rows(j).Item("visible")) Then
                Dim BC As New BoundColumn
                BC.HeaderText = VsXmlDs.Tables(0).Rows(j).Item("HeaderText")
                BC.SortExpression = VsXmlDs.Tables(0).Rows(j).Item("SortExpression")
                BC.DataField = VsXmlDs.Tables(0).Rows(j).Item("DataField")
                BC.ItemStyle.Width = New Unit(VsXmlDs.Tables(0).Rows(j).Item("Width").ToString)
                DataList_File.Columns.Add(BC)
            End If
        Next
        ' Auto-generation is switched off so the grid shows only the configured columns. Sorting
        ' is disabled for the root list, CID "0".
        DataList_File.AutoGenerateColumns = False
        If Request.QueryString("CID") = "0" Then
            DataList_File.AllowSorting = False
        Else
            DataList_File.AllowSorting = True
        End If

    End Sub

    ''' <summary>
    ''' An empty Type is derived from the request. A nonzero AddFlag, a CID, or Gdbh "mireMexSearch"
    ''' gives "CID". A search without Gdbh, or a request with no CID, gives "Search". A search with
    ''' any other Gdbh leaves Type empty, so no data source is set below.
    ''' </summary>
    Public Sub DataList_File_bind(ByVal Type As String)
        Dim linkType As String = Request.QueryString("XML")
        If Type = "" Then
            If AddFlag.Value <> 0 Then
                Type = "CID"
            Else
                If Request.QueryString("Type") = "Search" Then
                    If Request.QueryString("Gdbh") = "" Then
                        Type = "Search"
                    ElseIf Request.QueryString("Gdbh") = "mireMexSearch" Then
                        Type = "CID"
                    End If
                ElseIf Not Request.QueryString("CID") = "" Then
                    Type = "CID"
                Else
                    Type = "Search"
                End If

            End If
        End If
        Dim PageNum As Integer
        ' PageNo in the query string is zero-based; without it the first page is shown.
        If Not Request.QueryString("PageNo") = "" Then
            PageNum = Request.QueryString("PageNo")
        Else
            PageNum = 0
        End If
        Dim FB As New GARRAVEX_File
        Dim DataPageDate As New PageDate
        If Type = "CID" Then
            ' Calls ClickFileTitle in the left frame with the numeric CID, server and database.
            ' CLng throws if CID is not numeric.
            Response.Write("<script>top.left.frames[0].ClickFileTitle(" & CLng(Request.QueryString("CID")).ToString() & ",'" & FB.SerSVName & "','" & FB.SerDBName & "');</script>")
            ' The root list is paged directly by CID and nIdx. Other catalogs are first opened
            ' with the current sort, then paged with -1 and an empty string, the same arguments
            ' used after a search or a sort.
            If Request.QueryString("CID") = 0 Then
                DataPageDate = FB.F_Get_PageDate(Request.QueryString("CID"), Request.QueryString("nIdx"), GetTiaoShu(), PageNum)
            Else
                Dim orderString As String = String.Empty
                ' The sort is the stored column plus the current direction, such as "Subject ASC".
                ' With no stored column, an empty order string is passed.
                If Me.ViewState("SortExpression") IsNot Nothing Then
                    orderString = Me.ViewState("SortExpression") & " " & Order
                End If

                FB.F_OpenCategory(Request.QueryString("CID"), Request.QueryString("nIdx"), orderString)
                DataPageDate = FB.F_Get_PageDate(-1, "", GetTiaoShu(), PageNum)
            End If

            DataList_File.DataSource = DataPageDate.Date_Table
        ElseIf Type = "Search" Or linkType = "XML" Then
            DataPageDate = FB.F_Get_PageDate(-1, "", GetTiaoShu(), PageNum)
            DataList_File.DataSource = DataPageDate.Date_Table
        End If

        ' Must run after DataSource is set and before DataBind, so that configured columns missing
        ' from the data are removed first.
        DataList_File_Load()
        DataList_File.DataBind()
        Page_Logo.Text = SetAllowCustomPaging(DataPageDate.PageCount, DataPageDate.PageIndex)
        Page_Count.Text = DataPageDate.PageCount
        ' The pager uses the zero-based index; the hidden PageNo field holds it one-based, and
        ' LinkButton5_Click subtracts one again.
        PageNo.Value = DataPageDate.PageIndex + 1
        Data_Count.Text = "共有" & DataPageDate.DataCount.ToString & "条记录/每页显示" & GetTiaoShu().ToString & "条"
    End Sub


    ''' <summary>
    ''' Same check and reset as ReSet, but ClsPub.SV and ClsPub.DB are left unchanged.
    ''' </summary>
    Public Sub ChSession()
        Dim C As New GARRAVEX_UserConn
        If (Request.QueryString("SV") <> "" And Request.QueryString("DB") <> "") Then
            If Request.QueryString("SV") <> C.SerSVName Or Request.QueryString("DB") <> C.SerDBName Then
                C.U_ReSet(Request.QueryString("SV"), Request.QueryString("DB"))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Called once per data row from ItemDataBound, creating a new GARRAVEX_File each time.
    ''' </summary>
    Public Function GetExtLink(ByVal CID As Long) As String
        Dim FC As New GARRAVEX_File
        Return FC.F_Get_File_Ext_LinkString(CID)

    End Function

    ''' <summary>
    ''' Rows per page come from the available height: Session HeightPixel, or 345 by default, minus
    ''' 80 when the category picture shows, divided by 28. For example, 345/28 = 12.32 gives 12
    ''' rows, and with the picture 265/28 = 9.46 gives 9. The result is then clamped to FileMax and
    ''' afterwards to FileMix, so FileMix wins if the two conflict.
    ''' </summary>
    Function GetTiaoShu() As Integer
        Dim ul As New UserConfig
        Dim H As Integer
        If (Session("HeightPixel") <> Nothing) Then
            H = Session("HeightPixel")
        Else
            H = 345
        End If
        If ul.CategoryPic = True Then
            H = H - 80
        End If

        Dim R As Integer = System.Math.Round(System.Math.Round(H / 28))
        If R > ul.FileMax Then R = ul.FileMax
        If R < ul.FileMix Then R = ul.FileMix

        Return R

    End Function

    ''' <summary>
    ''' Kept in ViewState under FL_Order so the direction survives post-backs. The first read stores
    ''' and returns "ASC".
    ''' </summary>
    Public Property Order() As String
        Get
            If Me.ViewState("FL_Order") Is Nothing Then
                Me.ViewState("FL_Order") = "ASC"
            End If
            Return Me.ViewState("FL_Order")

        End Get
        Set(ByVal value As String)
            Me.ViewState("FL_Order") = value
        End Set
    End Property

    ''' <summary>
    ''' Flips the stored direction and returns the new value, so each call reverses it. Any value
    ''' other than exactly "ASC" becomes "ASC". It is called once per sort click.
    ''' </summary>
    Public Function GetOrder() As String

        If Order = "ASC" Then
            Order = "Desc"
        Else
            Order = "ASC"
        End If

        Return Order

    End Function

    ''' <summary>
    ''' Builds the pager HTML. strUrl is the request path without its query, and u carries SV, DB,
    ''' Xml=xml, Type and Gdbh so that each link reproduces the current list context.
    ''' </summary>
    Function SetAllowCustomPaging(ByVal PageCount As Integer, ByVal CurrentPageIndex As Integer) As String
        Dim strUrl As String = Request.RawUrl
        If strUrl.IndexOf("?") >= 0 Then strUrl = strUrl.Substring(0, strUrl.IndexOf("?"))
        Dim FB As New GARRAVEX_UserConn
        Dim u As String = "&SV=" & HttpUtility.UrlEncode(FB.SerSVName) & "&DB=" & HttpUtility.UrlEncode(FB.SerDBName) & "&Xml=xml" & "&Type=" & HttpUtility.UrlEncode(Request.QueryString("Type")) & "&Gdbh=" & HttpUtility.UrlEncode(Request.QueryString("Gdbh"))
        Dim cid As String = HttpUtility.UrlEncode(Request.QueryString("CID"))
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""
        ' First-page and back-ten links; the back-ten target is CurrentPageIndex - 10 as computed.
        s1 = "<a  href='" & strUrl & "?PageNo=0" & "&CID=" & cid & u & "'><img src='Images/first.gif'  border='0' title='回到首页'></a> "
        s1 = s1 & "<a  href='" & strUrl & "?PageNo=" & CurrentPageIndex - 10 & "&CID=" & cid & u & "'><img src='Images/up.gif'  border='0' title='前10页'></a> "
        ' Shows a window of up to seven page numbers. Near the start (index 3 or less), pages 0 to
        ' 6 that exist are shown. Near the end, the last seven are shown: for PageCount 20 and
        ' index 17, PageNo 13 to 19, labelled 14 to 20. Otherwise index-3 to index+3 are shown:
        ' for index 10, PageNo 7 to 13, labelled 8 to 14.
        If CurrentPageIndex <= 3 Then
            For i As Int16 = 0 To 6
                If i <= PageCount - 1 And i >= 0 Then
                    If i = CurrentPageIndex Then
                        s2 = s2 & "<b class='pageno'>" & CurrentPageIndex + 1 & "</b> "
                    Else
                        s2 = s2 & "<a class='pageno' href='" & strUrl & "?PageNo=" & CType(i, String) & "&CID=" & cid & u & "'><span>" & (i + 1).ToString & "</span></a> "
                    End If
                End If
            Next i
        ElseIf CurrentPageIndex + 3 >= PageCount - 1 Then
            For i As Int16 = 0 To 6
                ' The range check drops negative page numbers when there are fewer than seven
                ' pages.
                If PageCount - 7 + i <= PageCount - 1 And PageCount - 7 + i >= 0 Then
                    If PageCount - 7 + i = CurrentPageIndex Then
                        s2 = s2 & "<b class='pageno'>" & CurrentPageIndex + 1 & "</b> "
                    Else
                        s2 = s2 & "<a class='pageno' href='" & strUrl & "?PageNo=" & PageCount - 7 + i & "&CID=" & cid & u & "'><span>" & (PageCount - 6 + i).ToString & "</span></a> "
                    End If
                End If
            Next i
        Else
            For i As Int16 = CurrentPageIndex - 3 To CurrentPageIndex + 3
                If i = CurrentPageIndex Then
                    s2 = s2 & "<b>" & CurrentPageIndex + 1 & "</b> "
                Else
                    s2 = s2 & "<a href='" & strUrl & "?PageNo=" & CType(i, String) & "&CID=" & cid & u & "'>[" & (i + 1).ToString & "]</a> "
                End If
            Next i
        End If
        ' Forward-ten and last-page links; the last page index is PageCount - 1.
        s3 = s3 & "<a  href='" & strUrl & "?PageNo=" & CurrentPageIndex + 10 & "&CID=" & cid & u & "'><img src='Images/down.gif'  border='0' title='后10页'></a> "
        s3 = s3 & "<a   href='" & strUrl & "?PageNo=" & PageCount - 1 & "&CID=" & cid & u & "'><img src='Images/last.gif'  border='0' title='转到尾页'></a> "
        Return s1 & s2 & s3
    End Function


    ''' <summary>
    ''' Stores the clicked column in ViewState so later binds in DataList_File_bind reuse it.
    ''' GetOrder flips the direction once, and the query is rerun: a search uses values from a new
    ''' SearchValue, and anything else reopens the catalog.
    ''' </summary>
    Private Sub DataList_File_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DataList_File.SortCommand
        Try
            ViewState("SortExpression") = e.SortExpression
            Dim c As New GARRAVEX_File
            If Request.QueryString("Type") = "Search" Then
                Dim search = New SearchValue
                c.F_SuperSearch(search.CID, search.SearKey, search.OnlyArchive, search.OnlyNOArchive, search.OtherField, search.CateGory, search.Entry, search.FullText, search.T1, search.T2, e.SortExpression & " " & GetOrder)
            Else
                c.F_OpenCategory(Request.QueryString("CID"), Request.QueryString("nIdx"), e.SortExpression & " " & GetOrder)
            End If

            ' All headers lose their arrows, then the clicked column gets an up arrow for ASC or a
            ' down arrow otherwise. Order is read after GetOrder, so the arrow shows the new
            ' direction.
            For i As Integer = 0 To DataList_File.Columns.Count - 1
                DataList_File.Columns(i).HeaderText = DataList_File.Columns(i).HeaderText.Replace("↑", "")
                DataList_File.Columns(i).HeaderText = DataList_File.Columns(i).HeaderText.Replace("↓", "")
                If DataList_File.Columns(i).SortExpression = e.SortExpression Then
                    Dim Sorttag As String = IIf(Order = "ASC", "↑", "↓")
                    DataList_File.Columns(i).HeaderText &= Sorttag
                End If
            Next


            ' "Search" pages the query just rerun without reopening the catalog. The Catch branch
            ' binds the same way, so a failure still renders a page.
            DataList_File_bind("Search")
        Catch ex As Exception
            DataList_File_bind("Search")
        End Try

    End Sub


    ''' <summary>
    ''' A missing CID converts to 0 here. The root goes to the database page with the description
    ''' encoded as gb2312. A search returns to its catalog. Any other catalog goes to its parent
    ''' pid, or to the root when pid is DBNull.
    ''' </summary>
    Private Sub LinkButton_Return_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton_Return.Click
        If (Convert.ToInt64(Request.QueryString("CID")) = 0) Then
            Dim FC As New GARRAVEX_UserConn
            Dim DbName As String
            Dim dt As DataTable
            Dim Cls = New ZaltaTro.ClTo_G.Cls_GetDbName
            Dim dbconn As SqlClient.SqlConnection = FC.U_GetSqlDBconn
            Cls.OperationUid = FC.UserUID
            Cls.Password = FC.UserPsw
            Cls.ServerName = FC.SerSVName
            Cls.DatabaseName = FC.SerDBName
            dt = Cls.GetDbName(dbconn)
            dbconn.Close()
            DbName = ""
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    If Not IsDBNull(dt.Rows(0).Item("Description")) Then
                        DbName = dt.Rows(0).Item("Description")
                    End If

                End If
            End If
            DbName = HttpUtility.UrlEncode(DbName, System.Text.Encoding.GetEncoding("gb2312"))
            Response.Redirect("../MisFrame/misDataBase.aspx?DbDesc=" & DbName & "&SV=" & FC.SerSVName & "&Db=" & FC.SerDBName)
        ElseIf Request.QueryString("Type") = "Search" Then
            Response.Redirect("FileList.aspx?CID=" & Request.QueryString("CID"))
        Else
            Dim FileC As New GARRAVEX_File, dt As DataTable
            dt = FileC.P_GetCatalog(Request.QueryString("CID"))
            If IsDBNull(dt.Rows(0).Item("pid")) = False Then
                Dim pid As Integer = dt.Rows(0).Item("pid")
                Response.Redirect("FileList.aspx?SV=" & FileC.SerSVName & "&DB=" & FileC.SerDBName & "&CID=" & pid & "&Type=" & Request.QueryString("Type") & "&Gdbh=" & Request.QueryString("Gdbh"))
            Else
                Response.Redirect("FileList.aspx?CID=0")
            End If
        End If

    End Sub

    Private Sub LinkButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        If PageNo.Value <> "" Then
            ' The field is one-based, so entering 5 redirects with PageNo=4. Only the part of
            ' RawUrl before "?" is kept, and the context is rebuilt without Xml=xml.
            Dim gotoPageNo As Integer = PageNo.Value - 1
            Dim strUrl As String = Request.RawUrl.Substring(0, Request.RawUrl.IndexOf("?"))

            Dim fb As New GARRAVEX_UserConn

            Dim u As String = ""
            u = "&SV=" & fb.SerSVName & "&DB=" & fb.SerDBName & "&Type=" & Request.QueryString("Type") & "&Gdbh=" & Request.QueryString("Gdbh")
            Response.Redirect(strUrl & "?PageNo=" & gotoPageNo.ToString & "&CID=" & Request.QueryString("CID") & u)
        End If
    End Sub


    Private Sub DataList_File_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataList_File.ItemDataBound
        ' The header's first cell gets a floating check box whose client script checks or unchecks
        ' every row.
        If e.Item.ItemType = ListItemType.Header Then
            Dim DataGridCheck As New HtmlInputCheckBox
            DataGridCheck.Attributes.Add("onclick", "if(this.checked==true){allCheck();}else{allCheck();reverseCheck();}")
            DataGridCheck.Style.Add("float", "left")
            e.Item.Cells(0).Controls.AddAt(0, DataGridCheck)
        End If
        ' For data rows, the extension link HTML for the row's ID is appended to the first cell;
        ' the data item must have an ID field.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            e.Item.Cells(0).Text = e.Item.Cells(0).Text & GetExtLink(e.Item.DataItem("ID"))

        End If
    End Sub

    Private Sub DataList_File_Load()
        '添加新的列字段后列设置中没有字段时，重新登录浏览器，出现异常
        '为了解决该问题这里把所有不存的列去掉
        Dim view As DataView = DataList_File.DataSource
        ' Matches are collected first and removed in a second loop, because removing from Columns
        ' inside its own For Each would invalidate the enumeration.
        Dim removeCollection As New ArrayList
        For Each column As BoundColumn In DataList_File.Columns
            If Not view.Table.Columns.Contains(column.DataField) Then
                removeCollection.Add(column)
            End If
        Next
        For Each column As BoundColumn In removeCollection
            DataList_File.Columns.Remove(column)
        Next

    End Sub

End Class
