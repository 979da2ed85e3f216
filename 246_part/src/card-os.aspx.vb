Imports System.Data.SqlClient
Imports System.Web.UI.HtmlControls
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_U

Public Class Property_Card_OS
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared helper whose cnQuatatix connection is read in Page_Load and again by GetSubject, and
    ''' whose Gca member checks a category id on save.
    ''' </summary>
    Dim clPub As New ClsPub
    Dim cnn As SqlConnection
    ''' <summary>
    ''' Item id taken from the CID query-string value on every request; it keys the saved search
    ''' parameters, the rights lookup and the image frame.
    ''' </summary>
    Dim CID As Long
    ''' <summary>
    ''' Holds whichever table was loaded last, either the saved parameters or the category check on
    ''' save, and is disposed in Page_Unload.
    ''' </summary>
    Dim rs As DataTable
    ''' <summary>
    ''' Stays False unless the query string carries RIG and the user's rights allow writing, so by
    ''' default the page is read-only and save and delete refuse to write.
    ''' </summary>
    Dim RIG As Boolean
    ''' <summary>
    ''' Initialised True and not changed in this class, so only the first branch of the RIG block
    ''' runs and the tree control stays hidden.
    ''' </summary>
    Dim useNewInfo As Boolean = True
    Protected WithEvents IFRAME_Img As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Radio1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Radio2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents txtCategoryID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtPath As System.Web.UI.WebControls.TextBox
    Protected WithEvents imgPath As System.Web.UI.HtmlControls.HtmlImage
    Protected WithEvents MisTreeView1 As Control_MisTree_MisTreeView
    Protected WithEvents txtSearch As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDate1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents IMG1 As System.Web.UI.HtmlControls.HtmlImage
    Protected WithEvents RangeValidator1 As System.Web.UI.WebControls.RangeValidator
    Protected WithEvents txtDate2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents IMG2 As System.Web.UI.HtmlControls.HtmlImage
    Protected WithEvents RangeValidator2 As System.Web.UI.WebControls.RangeValidator
    Protected WithEvents ChOtherField As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Chfulltext As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Chcategory As System.Web.UI.WebControls.CheckBox
    Protected WithEvents ChCatalog As System.Web.UI.WebControls.CheckBox
    Protected WithEvents ChonlyArchive As System.Web.UI.WebControls.CheckBox
    Protected WithEvents ChonlyNOArchive As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CheckBox1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents dbList1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents RadioButton1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents CheckBox2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents dbList2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents RadioButton3 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton4 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents butDel As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents butSubmit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TDdv As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents frmSearch As System.Web.UI.HtmlControls.HtmlForm


#Region "  页面缓存设置  "

    ''' <summary>
    ''' 功能描述:设置页不缓存 
    ''' </summary>
    Private Sub SetPageNoCache()
        ' The absolute expiry one second in the past, zero Expires and both no-cache headers
        ' together stop browsers and proxies from serving a stale copy of the form.
        Me.Response.Buffer = True
        Response.ExpiresAbsolute = Now().AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

#End Region

    Protected Sub Page_Load(ByVal sender As Object,
                            ByVal e As System.EventArgs) _
                            Handles Me.Load

#Region "页面参数设置"

        SetPageNoCache()
        'Ajax.NET JSON Helper
        Ajax.Utility.RegisterTypeForAjax(GetType(Property_Card_OS))
#End Region
        ClsPub.DB = Request.QueryString("DB")
        cnn = clPub.cnQuatatix

        ' A missing CID gives 0; a value that is not numeric makes CLng throw before anything is
        ' rendered.
        CID = CLng(Request.QueryString("CID"))
        If Not Page.IsPostBack Then
            ' Saved values are loaded only on the first request; on postback the controls keep the
            ' posted values until a button handler reloads them.
            GetValues()
        End If
        Page.EnableViewState = False
        IFRAME_Img.Attributes.Add("src", "ProImage.aspx?ItemID=" & CID)

        If Not Request.QueryString("RIG") Is Nothing Then
            RIG = CBool(Request.QueryString("RIG"))
            Dim Grt As New Cls_GetRight With {.ID = CID}
            Grt.GetRight(cnn) '查询串的RIG只能收窄：可写与否按当前用户的权限取，如属性页所取
            ' The query string can only remove write access: RIG=True still ends False when the
            ' user has neither CanWrite nor CanOtherFieldWrite.
            RIG = RIG AndAlso (Grt.CanWrite Or Grt.CanOtherFieldWrite)
        End If
        ' In writable mode the client scripts keep the boxes consistent: at least one of
        ' Chcategory and ChCatalog stays checked, the two archive filters exclude each other, and
        ' CheckBox2 cannot be checked without CheckBox1.
        If RIG Then
            If useNewInfo Then
                MisTreeView1.Visible = False
                imgPath.Attributes.Add("onclick", "pulldownNew()")
            Else
                MisTreeView1.JavaScript = "treeItemClick(el);"
                MisTreeView1.InitSV = cnn.DataSource
                MisTreeView1.InitDB = cnn.Database
                MisTreeView1.DefaultClick = 0
                imgPath.Attributes.Add("onclick", "pulldown(pdT)")
            End If
            Radio1.Attributes.Add("onclick", "javascript:onRdF(true)")
            Radio2.Attributes.Add("onclick", "javascript:onRdF(false)")
            Chcategory.Attributes.Add("onclick", "javascript:if(!this.checked)ChCatalog.checked=true")
            ChCatalog.Attributes.Add("onclick", "javascript:if(!this.checked)Chcategory.checked=true")
            ChonlyArchive.Attributes.Add("onclick", "javascript:if(this.checked)ChonlyNOArchive.checked=false")
            ChonlyNOArchive.Attributes.Add("onclick", "javascript:if(this.checked)ChonlyArchive.checked=false")
            CheckBox1.Attributes.Add("onclick", "javascript:if(!this.checked)CheckBox2.checked=false")
            CheckBox2.Attributes.Add("onclick", "javascript:if(this.checked)CheckBox1.checked=true")
        Else
            Radio1.Enabled = False
            Radio2.Enabled = False
            RadioButton1.Enabled = False
            RadioButton2.Enabled = False
            RadioButton3.Enabled = False
            RadioButton4.Enabled = False
            butDel.Disabled = True
            butSubmit.Disabled = True

            txtPath.ReadOnly = True
            txtSearch.ReadOnly = True
            txtDate1.Disabled = True
            txtDate2.Disabled = True

            ChOtherField.Enabled = False
            Chfulltext.Enabled = False
            Chcategory.Enabled = False
            ChCatalog.Enabled = False
            ChonlyArchive.Enabled = False
            ChonlyNOArchive.Enabled = False

            CheckBox1.Enabled = False
            CheckBox2.Enabled = False
            dbList1.Enabled = False
            dbList2.Enabled = False
            imgPath.Disabled = True
            IMG1.Disabled = True
            IMG2.Disabled = True
        End If

    End Sub
    ''' <summary>
    ''' Fills the form from the single saved row for CID; when no table or no row comes back,
    ''' Allnull supplies the defaults instead.
    ''' </summary>
    Private Sub GetValues()
        Dim cls As New Cls_GetSearchPara With {.CID = CID}
        rs = cls.GetSearchPara(cnn)
        If Not rs Is Nothing Then
            If rs.Rows.Count > 0 Then
                With rs.Rows(0)
                    txtSearch.Text = .Item("SearchWord").ToString
                    If Not IsDBNull(.Item("StartDate")) Then
                        txtDate1.Value = CDate(.Item("StartDate")).ToShortDateString
                    End If
                    If Not IsDBNull(.Item("EndDate")) Then
                        txtDate2.Value = CDate(.Item("EndDate")).ToShortDateString
                    End If
                    ' Category and Catalog are stored as 0, 1, 5 or 6, so any value above 0 checks
                    ' the box; 5 and 6 also set the archive-only and non-archive-only filters
                    ' below.
                    Chfulltext.Checked = CShort(.Item("FullText")) > 0
                    ChOtherField.Checked = CShort(.Item("OtherField")) > 0
                    Chcategory.Checked = CShort(.Item("Category")) > 0
                    ChCatalog.Checked = CShort(.Item("Catalog")) > 0
                    ChonlyArchive.Checked = (CShort(.Item("Category")) = 5) Or (CShort(.Item("Catalog")) = 5)
                    ChonlyNOArchive.Checked = (CShort(.Item("Category")) = 6) Or (CShort(.Item("Catalog")) = 6)
                    ' A null CategoryID becomes 0, which sends the form into the no-category state
                    ' through Radio2null.
                    txtCategoryID.Value = IIf(IsDBNull(.Item("CategoryID")), 0, .Item("CategoryID"))
                    If CInt(txtCategoryID.Value) > 0 Then
                        Dim cls1 As New Cls_GetPath With {.CID = CLng(txtCategoryID.Value)}
                        txtPath.Text = cls1.GetPath(cnn)
                        Radio2.Checked = True
                    Else
                        Radio2null()
                    End If
                    If (Not IsDBNull(.Item("Description"))) _
                        AndAlso (Not .Item("Description").ToString = "") Then
                        ' Description holds up to two sort keys as "label*Boolean" joined by "|",
                        ' e.g. "题名*True|日期*False" checks both sort boxes, selects the two labels
                        ' and sets RadioButton2 True and RadioButton4 False; any segment after the
                        ' second is ignored.
                        Dim s As String() = .Item("Description").ToString.Split("|"c)
                        CheckBox1.Checked = True
                        dbList1.Text = s(0).Split("*"c)(0)
                        RadioButton2.Checked = CBool(s(0).Split("*"c)(1))
                        If s.Length > 1 Then
                            CheckBox2.Checked = True
                            dbList2.Text = s(1).Split("*"c)(0)
                            RadioButton4.Checked = CBool(s(1).Split("*"c)(1))
                        End If
                    End If
                End With
            Else
                Allnull()
            End If
        Else
            Allnull()
        End If
    End Sub

    ''' <summary>
    ''' Defaults for an item with no saved parameters: no category, empty search word, a date range
    ''' from two years ago to today, other-field and catalog search on, and no sorting.
    ''' </summary>
    Private Sub Allnull()
        Radio2null()
        txtSearch.Text = ""
        txtDate1.Value = Now.AddYears(-2).ToShortDateString
        txtDate2.Value = Now.ToShortDateString

        ChOtherField.Checked = True
        Chfulltext.Checked = False
        Chcategory.Checked = False
        ChCatalog.Checked = True
        ChonlyArchive.Checked = False
        ChonlyNOArchive.Checked = False

        CheckBox1.Checked = False
        CheckBox2.Checked = False
    End Sub

    ''' <summary>
    ''' Puts the category choice into the no-category state: Radio1 selected, the path box and
    ''' picker inactive, and a prompt text shown in place of a path.
    ''' </summary>
    Private Sub Radio2null()
        Radio2.Checked = False
        Radio1.Checked = True
        txtPath.Attributes.Add("disabled", Nothing)
        imgPath.Disabled = True
        imgPath.Style.Add("cursor", "none")
        txtPath.Text = "选择<指定分类>可以设置分类路径……"
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object,
                              ByVal e As System.EventArgs) _
                              Handles Me.Unload
        ' cnn is still Nothing if the request failed before the connection was read, hence the
        ' check.
        If Not cnn Is Nothing Then cnn.Close()
        If Not rs Is Nothing Then rs.Dispose()
    End Sub
    ''' <summary>
    ''' Called from client script through the Ajax registration in Page_Load; it reads its
    ''' connection from clPub directly and does not use the cnn field.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetSubject(ByVal tId As Integer) As String
        Dim s As String
        s = (New Cls_GetPath With {.CID = tId}).GetPath(clPub.cnQuatatix)
        ' An empty path means the chosen node cannot serve as a category, so a message starting
        ' with × is returned instead of a blank.
        If s = "" Then s = "×你选择的目录不能指定为分类！"
        clPub.cnQuatatix.Close()
        Return s
    End Function

    ''' <summary>
    ''' Builds the parameter object from the posted form, checks the chosen category still exists,
    ''' encodes the sort settings and writes them, then reloads the form from the database.
    ''' </summary>
    Protected Sub butSubmit_ServerClick(sender As Object, e As System.EventArgs) Handles butSubmit.ServerClick
        Dim cls As New Cls_UpdateSearchPara
        With cls
            .CID = CID
            .SearchWord = txtSearch.Text
            If IsDate(txtDate1.Value) Then .StartDate = CDate(txtDate1.Value)
            If IsDate(txtDate2.Value) Then .EndDate = CDate(txtDate2.Value)
            .FullText = CShort(IIf(Chfulltext.Checked, 1, 0))
            .OtherField = CShort(IIf(ChOtherField.Checked, 1, 0))
            .Category = CShort(IIf(Chcategory.Checked, 1, 0))
            .Catalog = CShort(IIf(ChCatalog.Checked, 1, 0))
            ' The archive filters replace the 1 flags, e.g. both search boxes checked plus
            ' archive-only gives Category 5 and Catalog 5; if both filters arrived checked, 6
            ' would win because its block runs second.
            If ChonlyArchive.Checked Then
                If .Category > 0 Then .Category = 5
                If .Catalog > 0 Then .Catalog = 5
            End If
            If ChonlyNOArchive.Checked Then
                If .Category > 0 Then .Category = 6
                If .Catalog > 0 Then .Catalog = 6
            End If
            .XMLa = -888
            ' The category id is used only with "specified category" selected and a numeric hidden
            ' value; an id whose catalog lookup returns no rows is saved as 0.
            If (Radio2.Checked) And (IsNumeric(txtCategoryID.Value)) Then
                .CategoryID = CInt(txtCategoryID.Value)
                If .CategoryID > 0 Then
                    clPub.Gca.CID = .CategoryID
                    rs = clPub.Gca.GetCatalog(cnn)
                    If rs.Rows.Count = 0 Then .CategoryID = 0
                End If
            Else
                .CategoryID = 0
            End If
            ' Example: 题名 descending, then 日期 ascending gives Desc "题名*True|日期*False" and StrOrder
            ' "Subject Desc,FileDate Asc"; Desc uses the same format GetValues splits when reading
            ' back.
            If CheckBox1.Checked Then
                .Desc = dbList1.Text & "*" & CStr(RadioButton2.Checked)
                .StrOrder = GetField(dbList1.Text, RadioButton2.Checked)
                If CheckBox2.Checked Then
                    .Desc = .Desc & "|" & dbList2.Text & "*" & CStr(RadioButton4.Checked)
                    .StrOrder = .StrOrder & "," & GetField(dbList2.Text, RadioButton4.Checked)
                End If
            Else
                .Desc = ""
                .StrOrder = ""
            End If
            ' AndAlso skips the database call entirely when RIG is False, so a read-only page
            ' reports failure without writing.
            If RIG AndAlso .UpdateSearchPara(cnn) Then
                Response.Write("<script>alert('修改完成！')</script>")
            Else
                Response.Write("<script>alert('修改失败，页面已过期或连接已断开！')</script>")
            End If
        End With
        ' Reloading makes the form show what was actually stored, including a category id reset to
        ' 0 above.
        GetValues()
    End Sub

    ''' <summary>
    ''' Deletion goes through the same UpdateSearchPara call as saving; the marker placed in
    ''' SearchWord is what tells it apart, and only CID and the dates are filled in besides.
    ''' </summary>
    Protected Sub butDel_ServerClick(sender As Object, e As System.EventArgs) Handles butDel.ServerClick
        Dim cls As New Cls_UpdateSearchPara
        With cls
            .CID = CID
            .SearchWord = "&&&Delete"
            If IsDate(txtDate1.Value) Then .StartDate = CDate(txtDate1.Value)
            If IsDate(txtDate2.Value) Then .EndDate = CDate(txtDate2.Value)
            If RIG AndAlso .UpdateSearchPara(cnn) Then
                Response.Write("<script>alert('删除完成！')</script>")
            Else
                Response.Write("<script>alert('删除失败，页面已过期或连接已断开！')</script>")
            End If
        End With
        GetValues()
    End Sub
    ''' <summary>
    ''' Maps a sort label from the drop-down list to a column name and appends the direction, e.g.
    ''' "密级" with bl True gives "MjID Desc"; any unknown label falls back to Tier_Sequence.
    ''' </summary>
    Private Function GetField(ByVal CN As String, ByVal bl As Boolean) As String
        Dim CS As String
        Select Case CN
            Case "编号"
                CS = "Tag"
            Case "题名"
                CS = "Subject"
            Case "责任者"
                CS = "Author"
            Case "日期"
                CS = "FileDate"
            Case "层内顺序"
                CS = "Tier_Sequence"
            Case "密级"
                CS = "MjID"
            Case "保管期限"
                CS = "Bgqx"
            Case "顺序号"
                CS = "FileNO"
            Case "缓急程度"
                CS = "Emergency"
            Case "存放地点"
                CS = "GeogID"
            Case "档号(类目)"
                CS = "ArchiveNO"
            Case "归档号"
                CS = "GDBH"
            Case Else
                CS = "Tier_Sequence"
        End Select
        Return CS & IIf(bl, " Desc", " Asc")
    End Function
End Class
