Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ZaltaTro.ClToMod
Namespace ASClass
    Public Class DataControl
#Region "私有变量"
        Private _Datatype As String
        Private _DataView As DataView
        Private _CatId As Long
        Private _TopNum As Integer
        Private _PageSize As Integer = 10
        Private _PageIndex As Integer
        Private _ShowAllow As Boolean
        Private _SelectedId As Long = 0
        Private _AllowClass As String
        Private _FooterTemplate As String
        Private _HeaderTemplate As String
        Private _ItemTemplate As String
        Private _SelectedItemTemplate As String
        Private _AllowTemplate As String
        Private _SelectedAllowTemplate As String
        Private _ControlClass As String
        Private _oPage As Page
        Private _Html_Control As System.Web.UI.HtmlControls.HtmlControl
        Private _PageDate As ASClass.Struct.PageDate = New ASClass.Struct.PageDate
        Private _SearchKey As String
        Private _SvName As String
        Private _DbName As String
#End Region
        '参数字符串转换成私有变量
        Public Sub SetPrivateVar()

            ' The type is read from the attribute text directly, without the QueryString lookup.
            ' It must be present, because the code below and the constructor call ToUpper and
            ' ToLower on it. It is matched case-insensitively.
            _Datatype = _Html_Control.Attributes("Datatype")
            ' TryParse leaves the field at 0 when the attribute is missing or not numeric. TopNum
            ' on the next line behaves the same way.
            Long.TryParse(GetAttributesString("CatId"), _CatId)
            Integer.TryParse(GetAttributesString("TopNum"), _TopNum)
            Dim NumTemp As Integer
            ' Assigned only when parsing succeeds, so a missing or bad PageSize keeps the default
            ' of 10.
            If Integer.TryParse(GetAttributesString("PageSize"), NumTemp) Then _PageSize = NumTemp
            ' VB string comparison treats Nothing as equal to String.Empty, so a QueryString
            ' lookup that finds no value is skipped here. A non-numeric value still goes through
            ' the implicit conversion and raises an exception.
            If GetAttributesString("PageIndex") <> String.Empty Then
                _PageIndex = (GetAttributesString("PageIndex"))
            End If
            ' Implicit conversion from the attribute text to Boolean; it decides whether
            ' GetHtmlControl appends the paging links.
            _ShowAllow = (_Html_Control.Attributes("ShowAllow"))
            If GetAttributesString("SelectedId") <> String.Empty Then
                _SelectedId = (GetAttributesString("SelectedId"))
            End If
            _AllowClass = _Html_Control.Attributes("AllowClass")
            _FooterTemplate = _Html_Control.Attributes("FooterTemplate")
            _HeaderTemplate = _Html_Control.Attributes("HeaderTemplate")
            _ItemTemplate = _Html_Control.Attributes("ItemTemplate")
            _SelectedItemTemplate = _Html_Control.Attributes("SelectedItemTemplate")
            _AllowTemplate = _Html_Control.Attributes("AllowTemplate")
            _SelectedAllowTemplate = _Html_Control.Attributes("SelectedAllowTemplate")
            _ControlClass = _Html_Control.Attributes("ControlClass")
            _SvName = GetAttributesString("SvName")
            _DbName = GetAttributesString("DbName")
            ' A blank SvName, or one equal to "def" in any case, falls back to the DbConn default;
            ' DbName below follows the same rule.
            If _SvName Is Nothing OrElse _SvName = String.Empty OrElse _SvName.ToLower = "def" Then
                _SvName = DbConn.SvName
            End If
            If _DbName Is Nothing OrElse _DbName = String.Empty OrElse _DbName.ToLower = "def" Then
                _DbName = DbConn.DbName
            End If
            '或者点击过来的时候是点击的 搜索的时候，传过来的是空的，就用session里面的值
            If _Datatype.ToUpper = "Search".ToUpper AndAlso String.IsNullOrEmpty(GetAttributesString("SearchKey")) Then
                ' A search request that carries no key reuses the key kept in session, so paging
                ' links that omit SearchKey keep showing the same results.
                _SearchKey = HttpContext.Current.Session("Session_SearchKey")
            Else
                If _Datatype.ToUpper = "Search".ToUpper Then
                    _SearchKey = GetAttributesString("SearchKey")
                    ' Storing the key here is what lets a later search request without SearchKey
                    ' find it at the line above.
                    HttpContext.Current.Session("Session_SearchKey") = _SearchKey
                End If

            End If
        End Sub
        '获取参数字符串属性
        Private Function GetAttributesString(ByVal AttributesName As String) As String
            ' Returns "" for a missing attribute. A value that starts with "QueryString" is
            ' redirected to the request: for example "QueryString:page" returns
            ' Request.QueryString("page"), which can be Nothing when that key is absent.
            Dim Rsg As String = _Html_Control.Attributes(AttributesName)
            If Rsg Is Nothing Then
                Return ""
            End If

            If Rsg.IndexOf("QueryString") = 0 Then
                Rsg = _oPage.Request.QueryString(Rsg.Replace("QueryString:", ""))
            End If
            Return Rsg
        End Function
        '实例并绑定数据
        Public Sub New(ByRef oPage As Page, ByVal Html_Control As System.Web.UI.HtmlControls.HtmlControl)
            ' Page and control must be stored first, because SetPrivateVar reads every setting
            ' from the control's attributes and the query string.
            Me._oPage = oPage
            Me._Html_Control = Html_Control
            SetPrivateVar() ' 设置好私有变量
            Dim Date_Table As DataTable
            ' Created after SetPrivateVar, so both helpers use the resolved server and database
            ' names, including the "def" fallback.
            Dim _GetPageData As New GetPageData(_SvName, _DbName)
            Dim GetCatalog As New GetCatalog(_SvName, _DbName)
            Date_Table = Nothing
            ' Each branch fills _PageDate and _DataView. A Datatype that matches no case leaves
            ' _DataView as Nothing, and GetHtmlControl's loop then has no view to iterate.
            Select Case _Datatype.ToLower
                Case "FileList".ToLower
                    Date_Table = GetCatalog.OpenCategory(_CatId, "")
                    '添加分页
                    _PageDate = _GetPageData.Get_PageData(Date_Table, _PageSize, _PageIndex)
                    _DataView = _PageDate.Date_Table
                Case "FileTop".ToLower
                    '获取热门的几个文件
                    Date_Table = GetCatalog.GetCatalogList(_CatId, _TopNum)
                    '添加分页
                    _PageDate = _GetPageData.Get_PageData(Date_Table, _PageSize, _PageIndex)
                    _DataView = _PageDate.Date_Table
                Case "Catone".ToLower
                    Date_Table = GetCatalog.GetCatalogOne(_CatId)
                    '添加分页
                    _PageDate = _GetPageData.Get_PageData(Date_Table, _PageSize, _PageIndex)
                    _DataView = _PageDate.Date_Table
                Case "Path".ToLower
                    '获取路径
                    Dim p As New ASClass.GetPath
                    ' The path text becomes a single-row table with columns ID and Path, so it
                    ' renders through the same item template mechanism as the list types.
                    Dim stre As String = p.Get_Path(_CatId, _SvName, _DbName)
                    Date_Table = New DataTable
                    Date_Table.Columns.Add("ID")
                    Date_Table.Columns.Add("Path")
                    Date_Table.Rows.Add(New String() {_CatId, stre})
                    '添加分页
                    _PageDate = _GetPageData.Get_PageData_NoCatalog(Date_Table, _PageSize, _PageIndex)

                    _DataView = _PageDate.Date_Table

                Case "Search".ToLower
                    '获取搜索的东西
                    If Not _SearchKey Is Nothing AndAlso _SearchKey.ToString <> String.Empty Then
                        Dim ss As New Search(_SvName, _DbName)
                        Date_Table = ss.SuperSearch(_CatId, _SearchKey, False, False, False, False, True, False, 99, "")
                        '添加分页

                        _PageDate = _GetPageData.Get_PageData(Date_Table, _PageSize, _PageIndex)
                        _DataView = _PageDate.Date_Table
                    Else
                        Date_Table = New DataTable
                        _PageDate = _GetPageData.Get_PageData_NoCatalog(Date_Table, _PageSize, _PageIndex)
                        _DataView = _PageDate.Date_Table
                    End If
                Case "DbList".ToLower
                    Dim s As New SvDb()
                    ' The database list is always read from DbConn.SvName, whatever SvName
                    ' attribute the control carries.
                    Date_Table = s.GetDbList(DbConn.SvName)
                    '添加分页
                    _PageDate = _GetPageData.Get_PageData_NoCatalog(Date_Table, _PageSize, _PageIndex)

                    _DataView = _PageDate.Date_Table

            End Select
        End Sub
        '返回控件
        Public Function GetHtmlControl() As System.Web.UI.HtmlControls.HtmlControl
            ' Output order is header, one rendered item per row, footer, then the paging block if
            ' ShowAllow is true.
            Dim _Control As New System.Web.UI.HtmlControls.HtmlGenericControl("Div")
            _Control.Attributes.Add("class", _ControlClass) '添加class

            Dim row As System.Data.DataRowView
            _Control.InnerHtml += _HeaderTemplate
            For Each row In _DataView
                If _DataView.Table.Columns.Contains("ID") Then

                    ' The selected template is used only when the table has an ID column, the
                    ' row's ID equals SelectedId and that template is non-empty. Nothing counts as
                    ' empty in this VB comparison, so any other row falls back to ItemTemplate.
                    If _SelectedId = row("ID") AndAlso Not _SelectedItemTemplate = String.Empty Then
                        _Control.InnerHtml += ItemTemplateString(_SelectedItemTemplate, row)
                    Else
                        _Control.InnerHtml += ItemTemplateString(_ItemTemplate, row)
                    End If
                Else
                    _Control.InnerHtml += ItemTemplateString(_ItemTemplate, row)
                End If


            Next
            _Control.InnerHtml += _FooterTemplate
            If _ShowAllow Then
                _Control.InnerHtml += SetAllowCustomPaging(_PageDate.PageCount, _PageDate.PageIndex)

            End If

            Return _Control
        End Function

        '模板字段替换
        Public Function ItemTemplateString(ByVal ItemTemplate As String, ByVal Rv As System.Data.DataRowView) As String

            Dim row As DataColumn
            ' Every column of the row's table fills its own {ColumnName} placeholder with the
            ' HTML-encoded text of that column's value.
            For Each row In Rv.DataView.Table.Columns
                '日期格式转换
                Dim RvText As String = Rv(row.ColumnName).ToString
                ' Non-null DateTime columns are shortened to yyyy-MM-dd before substitution.
                If row.DataType Is Type.GetType("System.DateTime") AndAlso Not IsDBNull(Rv(row.ColumnName)) Then
                    RvText = CDate(Rv(row.ColumnName)).ToString("yyyy-MM-dd")
                End If
                '实用。如果是文件大小到转字符串返回
                If row.ColumnName = "Size" AndAlso Not IsDBNull(Rv(row.ColumnName)) Then
                    ' A non-null column named Size is shown through SizeToString, e.g. 1536
                    ' becomes "1.50 KB".
                    RvText = SizeToString(Rv(row.ColumnName))
                End If
                ItemTemplate = ItemTemplate.Replace("{" & row.ColumnName & "}", HttpUtility.HtmlEncode(RvText))
            Next
            '图标地址。
            Dim CGet As New GARRAVEX.ICO.GetCreat()
            ' The icon placeholders read the row's Suffix column, so a template that uses them
            ' needs that column in the data. The returned path is inserted without HTML encoding.
            If ItemTemplate.IndexOf("{ImgPath32}") > -1 Then
                ItemTemplate = ItemTemplate.Replace("{ImgPath32}", CGet.GetSufImgPath(CStr(Rv("Suffix")), 0, 0, 0, "", "32", False))
            End If
            If ItemTemplate.IndexOf("{ImgPath16}") > -1 Then
                ItemTemplate = ItemTemplate.Replace("{ImgPath16}", CGet.GetSufImgPath(CStr(Rv("Suffix")), 0, 0, 0, "", "16", False))
            End If

            ' These run after the column loop, so a data column with the same name as SvName,
            ' DbName or SearchKey fills the placeholder first.
            ItemTemplate = ItemTemplate.Replace("{SvName}", HttpUtility.HtmlEncode(_SvName))
            ItemTemplate = ItemTemplate.Replace("{DbName}", HttpUtility.HtmlEncode(_DbName))
            ItemTemplate = ItemTemplate.Replace("{SearchKey}", HttpUtility.HtmlEncode(_SearchKey))

            Return ItemTemplate
        End Function
        '文件大小转换
        Public Function SizeToString(ByVal Size As Double) As String
            ' Worked values: 500 gives "500 Byte", 1536 gives "1.50 KB" and 3145728 gives "3.00
            ' MB". The thresholds are 1024 and 1024*1024.
            If Size < 1024 Then
                Return Size.ToString & " Byte"
            ElseIf Size < 1024 * 1024 Then
                Size = Size / 1024
                Return Size.ToString("0.00") & " KB"
            Else
                Size = Size / (1024 * 1024)
                Return Size.ToString("0.00") & " MB"
            End If
        End Function

        '分页代码
        Public Function SetAllowCustomPaging(ByVal PageCount As Integer, ByVal PageIndex As Integer) As String
            ' A PageIndex of -1 produces no paging block at all.
            If PageIndex = -1 Then Return ""
            Dim i As Int16

            Dim LastPage As String = ""
            Dim PageTemp As String = ""
            Dim NextPage As String = ""
            Dim HaveClass As String

            ' The previous-page link, labelled 上一页, is left out on the first page (index 0).
            If Not PageIndex = 0 Then
                LastPage = _AllowTemplate.Replace("{PageName}", "上一页").Replace("{PageIndex}", (PageIndex - 1).ToString) & Chr(13)
            End If

            ' Near the start the window is pages 0 to 6, clipped to PageCount. For PageCount=5 and
            ' PageIndex=2, indexes 0 to 4 are shown, labelled 1 to 5. Labels are the index plus
            ' one.
            If PageIndex <= 3 Then
                For i = 0 To 6
                    If i <= PageCount - 1 And i >= 0 Then
                        If i = PageIndex Then
                            PageTemp &= "" & _SelectedAllowTemplate.Replace("{PageName}", (i + 1).ToString).Replace("{PageIndex}", i.ToString) & Chr(13)
                        Else
                            PageTemp &= "" & _AllowTemplate.Replace("{PageName}", (i + 1).ToString).Replace("{PageIndex}", i.ToString) & Chr(13)
                        End If

                    End If
                Next
            ElseIf PageIndex + 3 >= PageCount - 1 Then
                For i = 0 To 6
                    ' Near the end the window is the last seven indexes, PageCount-7 to
                    ' PageCount-1, and negatives are skipped. For PageCount=20 and PageIndex=17
                    ' that gives 13 to 19; for PageCount=6 and PageIndex=4 it gives 0 to 5.
                    If PageCount - 7 + i <= PageCount - 1 And PageCount - 7 + i >= 0 Then
                        If PageCount - 7 + i = PageIndex Then
                            PageTemp &= "" & _SelectedAllowTemplate.Replace("{PageName}", PageCount - 7 + i + 1).Replace("{PageIndex}", PageCount - 7 + i) & Chr(13)
                        Else
                            PageTemp &= "" & _AllowTemplate.Replace("{PageName}", PageCount - 7 + i + 1).Replace("{PageIndex}", PageCount - 7 + i) & Chr(13)
                        End If

                    End If
                Next
            Else
                ' Reached only when PageIndex>3 and PageIndex+3<PageCount-1, so all seven indexes
                ' are valid pages. For PageCount=20 and PageIndex=10, indexes 7 to 13 are shown,
                ' labelled 8 to 14.
                For i = PageIndex - 3 To PageIndex + 3
                    If i = PageIndex Then
                        PageTemp &= "" & _SelectedAllowTemplate.Replace("{PageName}", i + 1).Replace("{PageIndex}", i.ToString) & Chr(13)
                    Else
                        PageTemp &= "" & _AllowTemplate.Replace("{PageName}", i + 1).Replace("{PageIndex}", i.ToString) & Chr(13)
                    End If

                Next
            End If
            ' The next-page link, labelled 下一页, is left out only when PageIndex is the last index,
            ' PageCount-1.
            If Not PageIndex = PageCount - 1 Then
                NextPage = _AllowTemplate.Replace("{PageName}", "下一页").Replace("{PageIndex}", (PageIndex + 1).ToString) & Chr(13)
            End If
            HaveClass = "<div class=""" & _AllowClass & """>" & LastPage & PageTemp & NextPage & "</div>"
            ' Placeholders are filled after the links are joined, so {ID} in any paging template
            ' becomes the category id, and the names below apply to every link.
            HaveClass = HaveClass.Replace("{ID}", _CatId)
            '添加sv db 
            HaveClass = HaveClass.Replace("{SvName}", HttpUtility.HtmlEncode(_SvName))
            HaveClass = HaveClass.Replace("{DbName}", HttpUtility.HtmlEncode(_DbName))
            HaveClass = HaveClass.Replace("{SearchKey}", HttpUtility.HtmlEncode(_SearchKey))
            Return HaveClass

        End Function

    End Class
    ''' <summary>
    ''' GetCatalog wraps three catalog queries. Each builds a request object with DbConn's user ID
    ''' and password, opens a connection for the stored server and database, and returns the
    ''' resulting DataTable.
    ''' </summary>
    Public Class GetCatalog
        Private _svName As String
        Private _dbName As String
        ''' <summary>
        ''' The parameterless form uses the DbConn default server and database.
        ''' </summary>
        Public Sub New()
            _svName = DbConn.SvName
            _dbName = DbConn.DbName

        End Sub
        Public Sub New(ByVal sv As String, ByVal db As String)
            _svName = sv
            _dbName = db
        End Sub
        Public Function GetCatalogList(ByVal CID As Long, ByVal TopNum As Integer) As DataTable
            Dim Clstaf As New ZaltaTro.ClTo_G.Cls_GetCatalogList
            Clstaf.CID = CID
            Clstaf.TopNum = TopNum
            Clstaf.OperationUid = DbConn.UserID
            Clstaf.Password = DbConn.UserPsw

            ' The Finally block closes the connection even when the query throws. When the query
            ' succeeds, the close runs after the result is taken for the Return.
            Dim conn As SqlConnection = DbConn.GetConn(_svName, _dbName)
            Try
                Return Clstaf.GetCatalogList(conn)
            Finally
                conn.Close()
            End Try
        End Function
        Public Function GetCatalogOne(ByVal CID As Long) As DataTable
            Dim ClsAcNe As New ZaltaTro.ClTo_G.Cls_GetCatalog
            ClsAcNe.OperationUid = DbConn.UserID
            ClsAcNe.Password = DbConn.UserPsw
            ClsAcNe.CID = CID
            ' Same connection pattern as GetCatalogList: the connection is closed in Finally after
            ' the result is obtained or an exception is thrown.
            Dim conn As SqlConnection = DbConn.GetConn(_svName, _dbName)
            Try
                Return ClsAcNe.GetCatalog(conn)
            Finally
                conn.Close()
            End Try
        End Function

        '打开目录。返回目录的信息

        Public Function OpenCategory(ByVal CID As Long, ByVal StrOrder As String) As DataTable
            ' The catalog opened here feeds the FileList type in DataControl. StrOrder is passed
            ' through unchanged, and DataControl always passes "".
            Dim ClsOPenCat As New ZaltaTro.ClTo_O.Cls_OpenCategory
            Dim conn As New SqlConnection
            ClsOPenCat.CID = CID
            ClsOPenCat.OperationUid = DbConn.UserID
            ClsOPenCat.Password = DbConn.UserPsw
            ClsOPenCat.XML = -888
            ClsOPenCat.StrOrder = StrOrder
            ' The connection used for the query is the one returned by DbConn.GetConn, and it is
            ' closed in Finally as in the other two methods.
            conn = DbConn.GetConn(_svName, _dbName)
            Try
                Return ClsOPenCat.OpenCategory(conn)
            Finally
                conn.Close()
            End Try
        End Function
    End Class
End Namespace
