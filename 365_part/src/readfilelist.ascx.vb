Imports System.Web.UI.WebControls
Imports System

Partial Class Web_Control_ReadFileList
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Image shown before every list entry's link in GetaCatData_body.
    ''' </summary>
    Public ImgSrc As String = "Images/arrow1.gif"
    ''' <summary>
    ''' Subjects longer than this are cut to this many characters and get "..." appended; with the
    ''' default 100, a 120-character subject shows its first 100 characters.
    ''' </summary>
    Public SubjectLen As Integer = 100
    ''' <summary>
    ''' DateOpen and TagOpen each add a 20% right-aligned column. They also set the subject column
    ''' width: both on gives 60%, one on gives 80%, neither gives 100%.
    ''' </summary>
    Public DateOpen As Boolean = True
    Public TagOpen As Boolean = True
    ''' <summary>
    ''' Link target for entries whose suffix contains "htm". When empty, it is filled from the Url
    ''' query value, but only if that value is an absolute http or https address; otherwise
    ''' ReadFile.aspx is used.
    ''' </summary>
    Public Url As String = String.Empty
    ''' <summary>
    ''' RowStyle, TitleStyle and RowTStyle are inserted as-is into style attributes. RowStyle goes
    ''' on each list cell, TitleStyle on the category heading cell, and RowTStyle on the cell that
    ''' wraps the list body.
    ''' </summary>
    Public RowStyle As String = ""
    Public TitleStyle As String = ""
    Public RowTStyle As String = ""
    Public CatLogo As String = ""

    ''' <summary>
    ''' Chooses one of three renderings from the Type query value: search results, newest messages,
    ''' or browsing category CID. The HTML is written into HtmlTable.Text.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Cleared on every load. Only the first request writes content, so a postback leaves the
        ' control empty.
        HtmlTable.Text = ""
        If Not Page.IsPostBack Then

            Dim CID As Long
            ' With no CID in the query, the system parameter gAID is used as the category.
            If Request.QueryString("CID") = "" Then
                '如不设置默认则取首分类。。
                Dim ReadValue As New ASClass.GetSysPara
                CID = Convert.ToInt64(ReadValue.GetSysPara("gAID"))
            Else
                CID = Request.QueryString("CID")
            End If

            ' Search passes CID -1. GetaCatData then skips the title lookup, and GetaCatData_body
            ' runs a search query instead of a category query.
            If Request.QueryString("Type") = "Search" Then
                '查询结果
                HtmlTable.Text = Me.GetaCatData(-1, True)
            ElseIf Request.QueryString("Type") = "NewMeg" Then
                '最新消息
                Dim ReadValue As New ASClass.GetSysPara
                ' Newest messages reuse the gAID category, shown as a last-level list with paging.
                Dim NewMegGAID As Long = CInt(ReadValue.GetSysPara("gAID"))
                HtmlTable.Text = Me.GetaCatData(NewMegGAID, True)
            Else
                Dim Dv As DataTable
                Dim FileCat As New ASClass.GetCatalog

                ' Rows under CID. IsLastCat checks whether any of them is a sub-category, meaning
                ' its Suffix starts with "#".
                Dv = FileCat.OpenCategory(CID, "")

                Dim IsLastCat As Boolean

                IsLastCat = Me.IsLastCat(Dv)
                If IsLastCat = True Then
                    '最末级分类直接绑定

                    HtmlTable.Text = Me.GetaCatData(CID, IsLastCat)

                Else
                    Dim SelDv As DataTable
                    Dim doR As DataRow()
                    Dim i As Integer

                    ' Clone copies only the schema. The loop then copies just the "#" rows, so
                    ' paging counts sub-categories and ignores plain entries.
                    SelDv = Dv.Clone
                    doR = Dv.Select("Suffix like '#*'")

                    For i = 0 To doR.Length - 1
                        SelDv.Rows.Add(doR(i).ItemArray)
                    Next

                    Dim PDcls As New ASClass.GetPageData '读分页数据
                    Dim PDstc As New ASClass.Struct.PageDate
                    ' RFpageNo is the same key the pager links write, so clicking a page number
                    ' reloads this view at that page.
                    Dim pageNo As Integer = IIf(Request.QueryString("RFpageNo") = "", 0, CInt(Request.QueryString("RFpageNo")))

                    ' Passes 5 where GetaCatData_body passes 8 or 20. The returned PageCount and
                    ' PageIndex feed the pager built below.
                    PDstc = PDcls.Get_PageData(SelDv, 5, pageNo)
                    Dv = PDstc.Date_Table.table

                    Dim j As Integer
                    Dim SubCID As Long
                    For j = 0 To Dv.Rows.Count - 1

                        ' Each sub-category on the current page becomes its own block: a title, a
                        ' More button, and its first eight entries.
                        If Dv.Rows(j)("suffix").ToString.IndexOf("#") <> -1 Then
                            SubCID = Dv.Rows(j)("ID")
                            HtmlTable.Text &= Me.GetaCatData(SubCID, IsLastCat)
                        End If

                    Next

                    Dim SetAllow As New ASClass.SetAllow
                    HtmlTable.Text &= "<table width='100%'  border='0' cellspacing='0' cellpadding='0'>"
                    HtmlTable.Text &= "<tr>"
                    HtmlTable.Text &= "<td align='right' height='30'>" & SetAllow.SetAllowCustomPaging(PDstc.PageCount, PDstc.PageIndex, "RFpageNo") & "&nbsp;</td>"
                    HtmlTable.Text &= "</tr>"
                    HtmlTable.Text &= "</table>"

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns True when Type is "more", which forces one full paged list even for a parent
    ''' category. Otherwise it returns True when no row's Suffix starts with "#"; an empty table
    ''' also gives True.
    ''' </summary>
    Public Function IsLastCat(ByVal Dt As DataTable) As Boolean
        '说明：得到是不是最末级分类

        Dim dRow() As DataRow

        If Request.QueryString("Type") = "more" Then
            Return True
        End If

        dRow = Dt.Select("Suffix like '#*'")
        If dRow.Length > 0 Then '有子节点不是末级分类
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Builds a two-row table: a heading row (logo, linked category title, optional More button),
    ''' then the list from GetaCatData_body. Links point back to the current page.
    ''' </summary>
    Public Function GetaCatData(ByVal CID As Long, ByVal IsLastCat As Boolean) As String
        '说明：得到分类html

        Dim CatLen As Integer = System.Web.HttpContext.Current.Request.RawUrl.IndexOf("?")
        If CatLen = -1 Then CatLen = System.Web.HttpContext.Current.Request.RawUrl.Length
        Dim url As String = AttrValue(System.Web.HttpContext.Current.Request.RawUrl.Substring(0, CatLen))

        ' This default title ("search results") stays when CID is -1 or the catalog lookup returns
        ' no rows.
        Dim CatT As String = "检索结果"
        Dim gc As ASClass.GetCatalog

        If CID <> -1 Then  '检索结果没有title
            gc = New ASClass.GetCatalog
            Dim GcT As DataTable = gc.GetCatalogOne(CID)
            If Not GcT Is Nothing Then
                If GcT.Rows.Count > 0 Then
                    CatT = System.Web.HttpUtility.HtmlEncode(GcT.Rows(0)("Subject").ToString)
                End If
            End If
        End If

        '源数据url用好像在这控件库用不了，就用手@人工制造
        Dim MoreUrl As String = String.Empty
        ' Carries MID forward, or CID when there is no MID, so each generated link keeps the
        ' top-level id across clicks.
        Dim pmid As String = IIf(Request.QueryString("MID") = "", Request.QueryString("CID"), Request.QueryString("MID"))

        ' The More link adds Type=more. On the next load IsLastCat returns True, and CID is shown
        ' as a full list of 20 per page with a pager.
        If IsLastCat = False Then
            MoreUrl = "<a href='" & url & "?MID=" & QueryValue(pmid) & "&CID=" & CID.ToString & "&Type=more&Url=" & QueryValue(Request.QueryString("Url")) & "' title='浏览更多' target='_self' ><img src='Images/btn_more.gif' border='0'></a>"
        End If

        Dim ReadFileHtml As String = String.Empty

        ReadFileHtml &= "<table width='100%' border='0' cellspacing='0' cellpadding='0'>"

        '分类标题行
        ReadFileHtml &= "<tr>"
        ReadFileHtml &= "<td style='" & Me.TitleStyle & "'><img src='" & Me.CatLogo & "' />&nbsp;&nbsp;&nbsp;&nbsp;<a href='" & url & "?MID=" & QueryValue(pmid) & "&CID=" & CID.ToString & "&Url=" & QueryValue(Request.QueryString("Url")) & "' title='浏览更多' target='_self' >" & CatT & "</a></td>"
        ReadFileHtml &= "<td  align='right' valign='bottom'><span style='font-size:12px;'>" & MoreUrl & "</span></td>"
        ReadFileHtml &= "</tr>"
        ReadFileHtml &= "<tr><td colspan='2' style='" & Me.RowTStyle & "'>"
        ReadFileHtml &= Me.GetaCatData_body(CID, IsLastCat)
        ReadFileHtml &= "</td></tr>"
        ReadFileHtml &= "</table>"

        Return ReadFileHtml
    End Function

    ''' <summary>
    ''' Gets rows from one of three sources: the first 8 of CID for a parent view, a 20-row search
    ''' page for CID -1, or a 20-row page of CID. Each row becomes a subject link with optional tag
    ''' and date cells, and the paged modes add a pager row.
    ''' </summary>
    Public Function GetaCatData_body(ByVal CID As Long, ByVal IsLastCat As Boolean) As String
        '说明：得到分类body html
        Dim GPDcls As New ASClass.GetPageData
        Dim PDstc As ASClass.Struct.PageDate
        Dim Dv As DataTable
        If IsLastCat = False Then
            '显示最下级节点的前八个
            PDstc = GPDcls.Get_PageData(CID, 8, 0)
            Dv = PDstc.Date_Table.Table
        Else
            If CID = -1 Then
                Dim PageNO As Integer = 0
                ' ASP.NET query keys ignore case, so "RFpageNO" reads the "RFpageNo" value written
                ' by the pager links.
                If Me.Request.QueryString("RFpageNO") <> "" Then
                    PageNO = Me.Request.QueryString("RFpageNO")
                End If
                ' A new SearchValue is passed, so no search criteria are set in this control.
                PDstc = GPDcls.Get_PageData(New ASClass.Struct.SearchValue, 20, PageNO)
                Dv = PDstc.Date_Table.Table
            Else
                Dim PageNO As Integer = 0
                If Me.Request.QueryString("RFpageNO") <> "" Then
                    PageNO = Me.Request.QueryString("RFpageNO")
                End If
                PDstc = GPDcls.Get_PageData(CID, 20, PageNO)
                Dv = PDstc.Date_Table.Table
            End If

        End If

        Dim ReadFileHtml As String = String.Empty
        Dim tKey As String

        ReadFileHtml &= "<table width='100%' border='0' cellspacing='0' cellpadding='0' style='table-layout:fixed;'>"

        Dim EmptyRowHtml As String = String.Empty
        EmptyRowHtml &= "<tr>"
        EmptyRowHtml &= "<td height='25'colspan='3' style='border-bottom-width: 1px;border-bottom-style: dashed;border-bottom-color: #CCCCCC;word-wrap: break-word;word-break : break-all; '>&nbsp;</td>"
        EmptyRowHtml &= "</tr>"

        '没数据
        If Dv Is Nothing Then
            ' A null or empty result returns this single blank dashed row instead of a list.
            Return EmptyRowHtml
        End If

        If Dv.Rows.Count = 0 Then
            Return EmptyRowHtml
        End If

        Dim Url As String
        Dim Target As String
        Dim i As Integer
        Dim OutSubjie As String
        Dim OutDate As String
        Dim Suffix As String
        Dim TagVal As String
        Dim BodyWidth As String
        Dim collspanNum As Integer
        For i = 0 To Dv.Rows.Count - 1

            tKey = String.Empty
            OutSubjie = Dv.Rows(i)("Subject").ToString
            ' FileDate must convert with CDate or the loop throws. The short date follows the
            ' current culture.
            OutDate = "(" & CDate(Dv.Rows(i)("FileDate")).ToShortDateString & ")"
            ' Suffix must be non-empty, because Substring(0, 1) reads its first character below.
            Suffix = Dv.Rows(i)("Suffix")
            ' The tag is encoded and wrapped in brackets; an empty tag gives an empty string.
            TagVal = IIf(Dv.Rows(i)("Tag").ToString = "", "", "[" & System.Web.HttpUtility.HtmlEncode(Dv.Rows(i)("Tag").ToString) & "]")

            tKey = "&nbsp;&nbsp;&nbsp;<img src='" & Me.ImgSrc & "'>&nbsp;"

            ' Truncation happens before encoding, so entity lengths do not count toward
            ' SubjectLen. The full subject still goes into the link's title attribute.
            If OutSubjie.Length > Me.SubjectLen Then
                OutSubjie = System.Web.HttpUtility.HtmlEncode(OutSubjie.Substring(0, Me.SubjectLen)) & "...&nbsp;"
            Else
                OutSubjie = System.Web.HttpUtility.HtmlEncode(OutSubjie)
            End If

            Dim UrlLen As Integer = System.Web.HttpContext.Current.Request.RawUrl.IndexOf("?")

            If UrlLen = -1 Then UrlLen = System.Web.HttpContext.Current.Request.RawUrl.Length
            Dim url_t As String = AttrValue(System.Web.HttpContext.Current.Request.RawUrl.Substring(0, UrlLen))

            '添加连接
            If Suffix.Substring(0, 1) = "#" Then
                Dim pmid As String = IIf(Request.QueryString("MID") = "", Request.QueryString("CID"), Request.QueryString("MID"))
                Url = url_t & "?MID=" & QueryValue(pmid) & "&CID=" & Dv.Rows(i)("Id").ToString
                Target = "_self"
            ElseIf Not (Suffix.ToLower.IndexOf("htm") = -1) Or Not (Suffix.ToLower.IndexOf("htm") = -1) Then
                ' Me.Url is a field, so the value resolved for the first "htm" row is reused for
                ' the remaining rows in this request.
                If Me.Url = String.Empty Then
                    Me.Url = Me.Request.QueryString("Url")
                    If Not IsWebLink(Me.Url) Then
                        Me.Url = String.Empty
                    End If
                End If
                If Me.Url = String.Empty Then
                    Url = "ReadFile.aspx?CID=" & Dv.Rows(i)("Id").ToString
                Else
                    Url = AttrValue(Me.Url) & "?CID=" & Dv.Rows(i)("Id").ToString
                End If
                Target = "_blank"
            Else
                ' All other suffixes open ReadFile.aspx in a new window.
                Url = "ReadFile.aspx?CID=" & Dv.Rows(i)("Id").ToString
                Target = "_blank"
            End If

            ' Target is left unquoted; it only ever holds "_self" or "_blank".
            OutSubjie = "<A HREF='" & Url & "' TARGET=" & Target & " title='" & AttrValue(Dv.Rows(i)("Subject").ToString) & "'>" & OutSubjie & "</a>"
            tKey &= OutSubjie

            BodyWidth = "100%"
            If Convert.ToBoolean(Me.TagOpen) And Convert.ToBoolean(Me.DateOpen) Then
                BodyWidth = "60%"
            ElseIf Convert.ToBoolean(Me.TagOpen) Or Convert.ToBoolean(Me.DateOpen) Then
                BodyWidth = "80%"
            End If

            ReadFileHtml &= "<tr>"
            ReadFileHtml &= "<td width='" & BodyWidth & "'  style='" & Me.RowStyle & " '>&nbsp;" & tKey & "</td>"

            If Me.TagOpen = True Then
                ' Sub-category rows keep the tag and date cells but leave them blank, so the
                ' columns stay aligned.
                If Suffix.Substring(0, 1) = "#" Then '分类没标签
                    TagVal = ""
                End If
                ReadFileHtml &= "<td width='20%'  style='" & Me.RowStyle & " ' align='right'>&nbsp;" & TagVal & "</td>"
            End If

            If Me.DateOpen = True Then
                If Suffix.Substring(0, 1) = "#" Then '分类没有日期
                    OutDate = ""
                End If
                ReadFileHtml &= "<td width='20%'  style='" & Me.RowStyle & " ' align='right'>&nbsp;" & OutDate & "</td>"
            End If


            ReadFileHtml &= "</tr>"
        Next

        ' The pager row spans 1 column plus one for each enabled tag or date column; with both on,
        ' the colspan is 3.
        If IsLastCat = True Then
            Dim SetAllow As ASClass.SetAllow
            collspanNum = 1

            ReadFileHtml &= "<tr>"

            If Me.TagOpen = True Then
                collspanNum += 1
            End If

            If Me.DateOpen = True Then
                collspanNum += 1
            End If

            SetAllow = New ASClass.SetAllow
            ReadFileHtml &= "<td height='25' colspan='" & collspanNum & "' style='word-wrap: break-word;word-break : break-all; ' align='right'>&nbsp;" & SetAllow.SetAllowCustomPaging(PDstc.PageCount, PDstc.PageIndex, "RFpageNo") & "</td>"
            ReadFileHtml &= "</tr>"

        End If

        ReadFileHtml &= "</table>"

        Return ReadFileHtml

    End Function

    ''' <summary>
    ''' URL-encodes the value and also turns "'" into %27, so it cannot end the single-quoted href
    ''' it is placed in. Nothing gives an empty string.
    ''' </summary>
    Private Shared Function QueryValue(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return System.Web.HttpUtility.UrlEncode(value).Replace("'", "%27")
    End Function

    ''' <summary>
    ''' Attribute-encodes the value and also turns "'" into &amp;#39;, for the single-quoted
    ''' attributes built above. Nothing gives an empty string.
    ''' </summary>
    Private Shared Function AttrValue(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return System.Web.HttpUtility.HtmlAttributeEncode(value).Replace("'", "&#39;")
    End Function

    ''' <summary>
    ''' True only for absolute http or https addresses. Relative paths, other schemes and Nothing
    ''' all return False.
    ''' </summary>
    Private Shared Function IsWebLink(ByVal value As String) As Boolean
        Dim u As Uri = Nothing
        If Uri.TryCreate(value, UriKind.Absolute, u) Then
            Return u.Scheme = Uri.UriSchemeHttp OrElse u.Scheme = Uri.UriSchemeHttps
        End If
        Return False
    End Function

End Class
